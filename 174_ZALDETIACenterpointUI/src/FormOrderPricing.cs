/*
 * Dialog for viewing and editing one quotation's pricing settings: payment terms, total extended
 * BAC, special routing charge, discount, price protection and development fund status. The
 * constructor fills the controls from the quote while m_bLoading is true, so change handlers do
 * not mark the form dirty. It then applies the user's rights and the quote's data to the
 * development fund section. Handlers keep edits in fields and set m_bFormDirty. OK validates those
 * values and writes them onto the quote, and if the discount changed it reprices each line through
 * its configurator on a worker thread and then applies tiered promotions per brand.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// This form writes edits onto the clsQuotation passed to the constructor only from
	/// btnOk_Click; FormDirty and the two Save...Specifically flags report what happened.
	/// </summary>
	public class FormOrderPricing : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private Guid m_gClientID;
		private clsQuotation m_Quote;
		/// <summary>
		/// Discount as a fraction, e.g. 0.25 for 25 %. It is derived from the quote as 1 -
		/// PriceAdjustmentFactor/2 and written back as 2 * (1 - discount).
		/// </summary>
		private float m_fDiscountPct;
		/// <summary>
		/// True while the constructor fills controls, so change handlers that check it skip marking
		/// the form dirty for programmatic changes.
		/// </summary>
		private bool m_bLoading;
		/// <summary>
		/// Set by user edits, or by LoadDefault when it fills in missing pay terms; btnOk_Click
		/// copies form values onto the quote only when this is true.
		/// </summary>
		private bool m_bFormDirty;
		/// <summary>
		/// Set only when the validated discount text differs from the quote's original discount; it
		/// makes btnOk_Click run UpdatePricing.
		/// </summary>
		private bool m_bUpdatePrice;
		/// <summary>
		/// Collects per-line error text from UpdatePricingThread; UpdatePricing creates a new one
		/// before each run and shows its text afterwards if any was added.
		/// </summary>
		private System.Text.StringBuilder m_sbUpdateThread;
		/// <summary>
		/// Registered date for price protection; today's date when the quote has none.
		/// </summary>
		private DateTime m_dtPriceProtectionDate;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

		/// <summary>
		/// Development fund date; DateTime.MinValue means none, and the date box stays empty.
		/// </summary>
		DateTime m_dtDevFundDate;
        DevFundStatuses m_eDevFundStatus;
		/// <summary>
		/// Development fund credit estimate; only values above zero are shown in lblDevFundEst.
		/// </summary>
		decimal m_decDevFundEst;

		ToolTip m_oCheckBoxTooltip;

		/// <summary>
		/// Scale factor captured in ScaleControl, used to scale the fixed pixel sizes in
		/// SetUpDevFundFields.
		/// </summary>
		SizeF m_sFactor;

		#region Windows Designer Generated Fields
		
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label lblBranchPaymentTerm;
		private System.Windows.Forms.TextBox txtBranchPaymentTerm;
		private System.Windows.Forms.Label lblTotalExtenedBAC;
		private System.Windows.Forms.TextBox txtTotalExtenedBAC;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.TextBox txtSpecialRoutingCharge;
		private System.Windows.Forms.Label lblSpecialRoutingCharge;
        private System.Windows.Forms.Label lblDiscount;
		private System.Windows.Forms.TextBox txtDiscount;
		private System.Windows.Forms.Panel panel3;
		private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox checkboxPriceProtection;
		private System.Windows.Forms.Label lblRegisteredDate;
        private System.Windows.Forms.Button btnCalculateCredit;
		private System.Windows.Forms.Panel panel4;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOk;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.TextBox txtRegDate;
        private System.Windows.Forms.ComboBox cboPriceProtectionStatus;
        private System.Windows.Forms.Label lblStatus;
		private System.Windows.Forms.Panel pnlDevFund;
		private System.Windows.Forms.GroupBox gbDevFund;
		private System.Windows.Forms.ComboBox cboDevFundStatus;
		private System.Windows.Forms.Label lblDevFundStatus;
		private System.Windows.Forms.Button btnDevFundCalculate;
		private System.Windows.Forms.Label lblDevFundRegDate;
		private System.Windows.Forms.CheckBox chkDevFund;
		private System.Windows.Forms.TextBox txtDevFundDate;
		private System.Windows.Forms.Label lblDevFundEst;
		private System.Windows.Forms.Button btnDevFundLegalDisclaimer;
		private System.Windows.Forms.Label lblChkDevFund;
		
		#endregion

		#region Constructor
		
		/// <summary>
		/// The order of steps matters. Controls must exist before Initialize and LoadDefault fill
		/// them, and both status combos must be filled before LoadDefault selects the quote's
		/// values. m_bLoading stays true until the defaults are in place.
		/// </summary>
		public FormOrderPricing(
			ZALDETIA.ApplicationObject.clsApplicationObject appObject,
			Guid clientID, 
			clsQuotation quote,
			WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
		{
			this.InitializeComponent();

			// F1 or the title-bar help button opens the introduction topic of the compiled help
			// file.
			hpHelpProvider = new HelpProvider();
			this.HelpButton = true;
			hpHelpProvider.HelpNamespace = "CenterPoint.chm";
			hpHelpProvider.SetHelpKeyword(this, "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm");
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_bLoading = true;
			m_bFormDirty = false;
			
			m_oAppObject = appObject;
			m_gClientID = clientID;
			m_Quote = quote;
			m_oProgrammingPoints = programmingPoints;

			Initialize();
            LoadPriceProtectionStatues();
            // Both Save...Specifically flags start false; only the read-only branch of btnOk_Click
            // sets them to true.
            SavePriceProtectionStatusSpecifically = false;

			LoadDevFundStatuses();
			SaveDevFundStatusSpecifically = false;

			LoadDefault();
			
			m_bLoading = false;
			m_bUpdatePrice = false;

			// Runs after m_bLoading is cleared, so a control change it causes would count as a
			// user edit in the handlers.
			SetUpDevFundFields();
		}

		/// <summary>
		/// Refreshes the estimate text before changing visibility, so the label never shows a stale
		/// amount.
		/// </summary>
		private void SetDevFundEstVisible(bool bVisible)
		{
			this.UpdateDevFundEstLabelText();
			this.btnDevFundCalculate.Visible = bVisible;
			this.lblDevFundEst.Visible = bVisible;
		}

		/// <summary>
		/// Called by WinForms autoscaling; the factor is kept so that hard-coded sizes elsewhere
		/// can be scaled the same way.
		/// </summary>
		protected override void ScaleControl(System.Drawing.SizeF factor, System.Windows.Forms.BoundsSpecified specified)
		{
			base.ScaleControl (factor, specified);
			
			m_sFactor = factor;
		}

		/// <summary>
		/// Decides which development fund controls are shown and whether chkDevFund may be used,
		/// based on security, user type, quote status and quote header data; it may also
		/// recalculate the estimate.
		/// </summary>
		private void SetUpDevFundFields()
		{
			// Without the DevFundCalculation right the whole section is hidden, and the button row
			// and form height are set to fixed sizes scaled by m_sFactor.
			if (m_oAppObject.User.ValidateSecurity("DevFundCalculation") == false)
			{
				pnlDevFund.Visible = false;
				this.btnDevFundLegalDisclaimer.Visible = false;

				this.panel4.Top = UIHelper.ScaleHeight(319, m_sFactor);
				this.Height = UIHelper.ScaleHeight(380, m_sFactor);

				return;
			}

			// bRestricted is true only when the status is NonApplicable or Applicable and either
			// the user is a manufacturer or AllLinesPastLRD is false.
			bool bRestricted = false;
            if (m_Quote.DevFundStatus == DevFundStatuses.NonApplicable || m_Quote.DevFundStatus == DevFundStatuses.Applicable)
            {
				if (m_oAppObject.User.Manufacturer)
				{
					bRestricted = true;
				}
				else
				{
					if (!m_Quote.AllLinesPastLRD)
					{
						bRestricted = true;
					}
				}
			}

			// For any status other than NonApplicable the estimate is recalculated from
			// configuration, replacing the value LoadDefault took from the quote. A non-empty
			// error text shows the message and hides the estimate.
			if (m_Quote.DevFundStatus != DevFundStatuses.NonApplicable)
			{
				string sError;
				m_decDevFundEst = DevelopmentFundDiscountPricingSettings.CalculateDevFundTotalCredit(m_oAppObject.AppConfig, m_Quote, out sError);
				
				if (string.IsNullOrEmpty(sError))
				{
					SetDevFundEstVisible(true);
				}
				else
				{
					ZALDETIABox.Show("There was an error updating the development fund discount pricing estimate." + Environment.NewLine + sError, "Order Pricing");
					SetDevFundEstVisible(false);
				}
			}
			else
			{
				SetDevFundEstVisible(false);
			}

			// The tooltip is created only when configured text exists, and it is attached to both
			// the checkbox and its companion label.
			if (m_oAppObject.AppConfig.DevFundCalculationCheckboxTooltip != null &&
				m_oAppObject.AppConfig.DevFundCalculationCheckboxTooltip.Length > 0)
			{
				m_oCheckBoxTooltip = new System.Windows.Forms.ToolTip();
				m_oCheckBoxTooltip.SetToolTip(this.chkDevFund, m_oAppObject.AppConfig.DevFundCalculationCheckboxTooltip);
				m_oCheckBoxTooltip.SetToolTip(this.lblChkDevFund, m_oAppObject.AppConfig.DevFundCalculationCheckboxTooltip);

			}

			// The checkbox stays enabled only when bRestricted is true and every check below
			// passes; once a check sets bDisableCheckbox, no later step clears it.
			bool bDisableCheckbox = !bRestricted;

			// Business Segment and Market Segment must be populated
			if (m_Quote.LineItemMasters.Count == 0 ||
				m_Quote.Opportunity == null)
			{
				bDisableCheckbox = true;
			}
			// With no header XML the checkbox is disabled. Otherwise BusinessSegmentID, then
			// MarketSegment, must exist under
			// QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader with non-empty text.
			// Malformed XML makes LoadXml throw out of the constructor.
			if (bDisableCheckbox == false && m_Quote.QuoteHeader.QuoteHeaderXML != null &&
				m_Quote.QuoteHeader.QuoteHeaderXML.Length > 0)
			{
				System.Xml.XmlDocument xmlDocQuoteHeader = new System.Xml.XmlDocument();
				xmlDocQuoteHeader.LoadXml(m_Quote.QuoteHeader.QuoteHeaderXML);
				System.Xml.XmlNode xmlRoot = xmlDocQuoteHeader.DocumentElement;
				System.Xml.XmlNode xmlNode = xmlRoot.SelectSingleNode("QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/BusinessSegmentID");
				if (xmlNode != null && xmlNode.InnerText.Length > 0)
				{
					if (xmlNode.InnerText.Length == 0)
					{
						bDisableCheckbox = true;
					}
				}
				else
				{
					bDisableCheckbox = true;
				}

				if (bDisableCheckbox == false)
				{
					xmlNode = xmlRoot.SelectSingleNode("QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/MarketSegment");
					if (xmlNode != null && xmlNode.InnerText.Length > 0)
					{
						if (xmlNode.InnerText.Length == 0)
						{
							bDisableCheckbox = true;
						}
					}
					else
					{
						bDisableCheckbox = true;
					}
				}
			}
			else
			{
				bDisableCheckbox = true;
			}

			// Opportunity Account Status
			if (bDisableCheckbox == false)
			{
				if (m_Quote.Opportunity.AccountStatus == null || string.IsNullOrEmpty(m_Quote.Opportunity.AccountStatus))
				{
					bDisableCheckbox = true;
				}
			}

			if (bDisableCheckbox)
			{
				this.chkDevFund.Enabled = false;
			}

			// The disclaimer button is hidden when no disclaimer text is configured.
			if (m_oAppObject.AppConfig.DevFundCalculationDisclaimer == null ||
				m_oAppObject.AppConfig.DevFundCalculationDisclaimer.Length == 0)
			{
				this.btnDevFundLegalDisclaimer.Visible = false;
			}
		}

        /// <summary>
        /// Adds every PriceProtectionStatuses value in Enum.GetValues order, which is ascending by
        /// underlying value. LoadDefault later selects the quote's status as a boxed enum, which
        /// matches these items by Equals.
        /// </summary>
        private void LoadPriceProtectionStatues()
        {
            this.cboPriceProtectionStatus.BeginUpdate();
            this.cboPriceProtectionStatus.Items.Clear();

            foreach (PriceProtectionStatuses item in Enum.GetValues(typeof(PriceProtectionStatuses)))
            {
                this.cboPriceProtectionStatus.Items.Add(item);
            }

            this.cboPriceProtectionStatus.EndUpdate();
        }

		/// <summary>
		/// Like LoadPriceProtectionStatues, but it selects index 0 at once. That fires
		/// cboDevFundStatus_SelectedIndexChanged while m_bLoading is true, which unchecks
		/// chkDevFund without marking the form dirty.
		/// </summary>
		private void LoadDevFundStatuses()
		{
			this.cboDevFundStatus.BeginUpdate();
			this.cboDevFundStatus.Items.Clear();
			
			foreach(DevFundStatuses item in Enum.GetValues(typeof(DevFundStatuses)))
			{
				this.cboDevFundStatus.Items.Add(item);
			}

			this.cboDevFundStatus.SelectedIndex = 0;
			this.cboDevFundStatus.EndUpdate();
		}

		/// <summary>
		/// btnCalculateCredit is made visible only for manufacturers who hold
		/// PriceProtectionCalculation.
		/// </summary>
		private void Initialize()
		{
			this.Icon = m_oAppObject.AppConfig.ApplicationIconActual;

			//only for manufacture and have priviledge to calcualte
			if (m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("PriceProtectionCalculation"))
			{
				this.btnCalculateCredit.Visible = true;
			}
		}

		public bool FormDirty
		{
			get
			{
				return m_bFormDirty;
			}
		}

        public bool SavePriceProtectionStatusSpecifically { get; set; }
        public bool SaveDevFundStatusSpecifically{get;set;}

		/// <summary>
		/// Copies the quote's values into the controls and the backing fields that btnOk_Click
		/// later writes back.
		/// </summary>
		private void LoadDefault()
		{
			// Branch Payment Term
			if (m_Quote.PayTermsCode.Length > 0)
			{
				this.txtBranchPaymentTerm.Text = m_Quote.PayTermsCode;
			}
			else
			{
				if (m_Quote.quoteShippingInfo.ClientShippingRecordID != Guid.Empty)
				{
					PayTerms payTerms = m_oAppObject.DataAccess.GetPayTermsForClientShipAddress(m_Quote.quoteShippingInfo.ClientShippingRecordID);
					if (payTerms != null)
					{
						this.txtBranchPaymentTerm.Text = payTerms.PayTermsCode;
						m_bFormDirty = true;
					}
				}
				else if (m_gClientID != Guid.Empty)
				{
					PayTermsList payTermsList = m_oAppObject.DataAccess.GetPayTerms(m_gClientID);
					if (payTermsList.Count > 0)
					{
						this.txtBranchPaymentTerm.Text = payTermsList[0].PayTermsCode;
						m_bFormDirty = true;
					}
				}
			}

			// Total Extened BAC
			double dTotalExtenedBAC = 0;
			// Sum of DealerPrice times OrderQty over all lines, e.g. 10.00 x 3 + 5.00 x 2 = 40,
			// shown in the current culture's currency format.
			if (m_Quote != null)
			{
				foreach (clsLineItemMaster lineItemMaster in m_Quote.LineItemMasters)
				{
					foreach (clsLineItem lineItem in lineItemMaster)
					{
						dTotalExtenedBAC += lineItem.DealerPrice * lineItem.POLineItem.OrderQty;
					}
				}
				this.txtTotalExtenedBAC.Text = dTotalExtenedBAC.ToString("C");
			}

			// Special Routing Charge
			if (m_Quote != null)
			{
				this.txtSpecialRoutingCharge.Text = m_Quote.SpecialRoutingCharge.ToString("C");
			}

			// Discount
			if (!m_oAppObject.User.Manufacturer)
			{
				this.txtDiscount.ReadOnly = true;
				this.txtDiscount.BackColor = System.Drawing.SystemColors.Control;
			}
			// E.g. a PriceAdjustmentFactor of 1.5 gives 1 - 0.75 = 0.25, shown as a percent.
			// Setting Text fires txtDiscount_TextChanged, which parses the text back into
			// m_fDiscountPct.
			m_fDiscountPct = 1 - m_Quote.PriceAdjustmentFactor/2;
            this.txtDiscount.Text = m_fDiscountPct.ToString("P");

            // Price Protection
            this.checkboxPriceProtection.Checked = m_Quote.PriceProtection;
            // A quote without a registered date shows today's date, and OK writes that date back
            // if price protection is on.
            if (m_Quote.PriceProtectionDate == DateTime.MinValue)
            {
                m_dtPriceProtectionDate = System.DateTime.Today;
            }
            else
            {
                m_dtPriceProtectionDate = m_Quote.PriceProtectionDate;
            }
            txtRegDate.Text = m_dtPriceProtectionDate.ToString("D");

            // This selection fires cboPriceProtectionStatus_SelectedIndexChanged, which does
            // nothing while loading.
            cboPriceProtectionStatus.SelectedItem = m_Quote.PriceProtectionStatus;

			// Development Fund
			if (m_oAppObject.User.ValidateSecurity("DevFundCalculation"))
			{
				if (m_Quote.DevFundStatus > DevFundStatuses.NonApplicable)
				{
					chkDevFund.Checked = true;

					if (m_oAppObject.User.Manufacturer)
					{
						cboDevFundStatus.Enabled = true;
					}

					m_eDevFundStatus = m_Quote.DevFundStatus;
					cboDevFundStatus.SelectedItem = m_eDevFundStatus;
					
					m_dtDevFundDate = m_Quote.DevFundDate;
					if (m_dtDevFundDate != System.DateTime.MinValue)
					{
						txtDevFundDate.Text = m_dtDevFundDate.ToString("D");
					}
					
					// A stored estimate of zero or less leaves m_decDevFundEst at zero, and the
					// label then stays empty.
					if (m_Quote.DevFundEst > 0)
					{
						m_decDevFundEst = m_Quote.DevFundEst;
					}
					UpdateDevFundEstLabelText();
				}
				else
				{
					chkDevFund.Checked = false;
				}
			}
		}

		/// <summary>
		/// Blank label text for an estimate of zero or less; otherwise the amount in currency
		/// format, e.g. 1250 becomes "*Possible credit amount: $1,250.00" in en-US.
		/// </summary>
		private void UpdateDevFundEstLabelText()
		{
			if (m_decDevFundEst > 0)
			{
				this.lblDevFundEst.Text = string.Format("*Possible credit amount: {0:C}", m_decDevFundEst);
			}
			else
			{
				this.lblDevFundEst.Text = "";
			}
		}

		#endregion

		#region Form Event Handlers
				
		/// <summary>
		/// Opens the price protection calculation modally; its result is not read here.
		/// </summary>
		private void btnCalculateCredit_Click(object sender, System.EventArgs e)
		{
            FormLastProtectedDay frm = new FormLastProtectedDay(m_Quote, m_oAppObject, m_oProgrammingPoints);
			frm.ShowDialog(this);
		}

		/// <summary>
		/// The read-only check runs first, then discount and date validation, then saving of the
		/// dirty fields. Every path that closes the dialog sets DialogResult.OK.
		/// </summary>
		private void btnOk_Click(object sender, System.EventArgs e)
		{
            // A price protection change counts only while the checkbox is ticked. A development
            // fund change is either a different status or a different estimate.
            bool bChangedPriceProtectionStatus = checkboxPriceProtection.Checked &&
                (m_Quote.PriceProtectionStatus != (PriceProtectionStatuses)cboPriceProtectionStatus.SelectedItem);
			bool bChangedDevFundStatus = ((m_Quote.DevFundStatus == (DevFundStatuses)cboDevFundStatus.SelectedItem) == false ||
				m_Quote.DevFundEst != m_decDevFundEst);

			WeltaRia.ProgrammingPoints.QuoteIsReadOnlyCheckParameters oQuoteIsReadOnlyCheckParameters = new WeltaRia.ProgrammingPoints.QuoteIsReadOnlyCheckParameters(m_Quote, m_oAppObject);
			// A quote counts as read-only if either the programming point reports it so or the
			// quote's own flag is set.
			if (m_oProgrammingPoints.QuoteIsReadOnlyCheck(oQuoteIsReadOnlyCheckParameters).ReadOnly || m_Quote.ReadOnly)
			{
				if (bChangedPriceProtectionStatus || bChangedDevFundStatus)
				{
					string sQuestion = string.Empty;
					if (bChangedPriceProtectionStatus && bChangedDevFundStatus)
					{
						sQuestion = "This quote is read only.  Would you like to save the price protection and development fund discount pricing changes on this quote and reload it?";
					}
					else if (bChangedPriceProtectionStatus)
					{
						sQuestion = CenterpointUIResources.Strings.PriceProtectionStatusUpdateOnReadOnlyQuote;
					}
					else
					{
						sQuestion = "This quote is read only.  Would you like to save the development fund discount pricing changes on this quote and reload it?";
					}
					
					if (sQuestion.Length > 0)
					{
						DialogResult drRecomputeCredit = MessageBox.Show(sQuestion, CenterpointUIResources.Strings.PriceProtection, MessageBoxButtons.YesNo);
						// Yes saves only the changed sections, sets the matching
						// Save...Specifically flag and closes with OK. No returns with nothing
						// saved and the dialog still open.
						if (drRecomputeCredit == DialogResult.Yes)
						{
							if (bChangedPriceProtectionStatus)
							{
								m_Quote.PriceProtectionStatus = (PriceProtectionStatuses)cboPriceProtectionStatus.SelectedItem;
								m_Quote.PriceProtection = true;
								m_Quote.PriceProtectionDate = this.m_dtPriceProtectionDate;
								SavePriceProtectionStatusSpecifically = true;
							}

							if (bChangedDevFundStatus)
							{
								m_Quote.DevFundStatus = (DevFundStatuses)cboDevFundStatus.SelectedItem;
								m_Quote.DevFundDate = m_dtDevFundDate;
								m_Quote.DevFundEst = m_decDevFundEst;

								SaveDevFundStatusSpecifically = true;
							}

							DialogResult = DialogResult.OK;
							Close();
						}
						return;
					}
				}
			}

			// Reached for writable quotes, or for read-only ones without status changes. A
			// discount from -100 % to 100 % keeps PriceAdjustmentFactor between 0 and 4.
			if (m_fDiscountPct < -1 || m_fDiscountPct > 1)
			{
                MessageBox.Show(CenterpointUIResources.Strings.DiscountMustBeBetween100And100PleaseReEnter, CenterpointUIResources.Strings.OrderPricing);
				return;
			}

			// Ticked price protection needs a registered date; LoadDefault's default of today
			// normally satisfies this.
			if (this.checkboxPriceProtection.Checked == true  && 
				m_dtPriceProtectionDate == DateTime.MinValue)
			{
                MessageBox.Show(CenterpointUIResources.Strings.ARegisteredDateIsRequiredForPriceProtection, CenterpointUIResources.Strings.OrderPricing);
				return;
			}
			
			// All edited values are written back together. The price protection date is written
			// only when price protection is on.
			if (m_bFormDirty)
			{
				m_Quote.PayTermsCode = this.txtBranchPaymentTerm.Text;
				// Inverse of the load formula: a discount of 0.25 gives 2 * 0.75 = 1.5.
				m_Quote.PriceAdjustmentFactor = 2 * (1 - m_fDiscountPct);
				m_Quote.PriceProtection = this.checkboxPriceProtection.Checked;
				if (m_Quote.PriceProtection == true)
				{
					m_Quote.PriceProtectionDate = m_dtPriceProtectionDate;
				}
                m_Quote.PriceProtectionStatus = (PriceProtectionStatuses)cboPriceProtectionStatus.SelectedItem;

				m_Quote.DevFundStatus = (DevFundStatuses)cboDevFundStatus.SelectedItem;
				m_Quote.DevFundDate = m_dtDevFundDate;
				m_Quote.DevFundEst = m_decDevFundEst;

				// Repricing runs only after the quote holds the new PriceAdjustmentFactor, because
				// the margin updates read it from the quote.
				if (m_bUpdatePrice == true)
				{
					UpdatePricing();
				}
				
				DialogResult = DialogResult.OK;
				Close();
			}
			else
			{
				// Nothing was edited, so the quote is left untouched but the result is still OK.
				DialogResult = DialogResult.OK;
				Close();
			}
		}

		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Strips a trailing " %" or "%" and stores the number as a fraction, e.g. "12.5 %" gives
		/// 12.5 / 100 = 0.125.
		/// </summary>
		private void txtDiscount_TextChanged(object sender, System.EventArgs e)
		{
			try
			{
				string sValue = txtDiscount.Text;
				if (sValue.EndsWith(" %"))
				{
					sValue = sValue.Substring(0, sValue.Length-2);
				}
				else if (sValue.EndsWith("%"))
				{
					sValue = sValue.Substring(0, sValue.Length-1);
				}
				// float.Parse uses the current culture. Text it cannot parse throws, and the empty
				// catch keeps the previous value.
				this.m_fDiscountPct = float.Parse(sValue)/100;
			}
			catch {}
		}

		/// <summary>
		/// Runs when focus leaves the box. It reformats the text from m_fDiscountPct, so text that
		/// failed to parse snaps back to the last good value.
		/// </summary>
		private void txtDiscount_Validated(object sender, System.EventArgs e)
		{
			txtDiscount.Text = this.m_fDiscountPct.ToString("P");
			// The comparison uses formatted strings, so differences below the display precision do
			// not count as a change.
			float fOriginalDiscount = 1 - m_Quote.PriceAdjustmentFactor/2;
			if (!m_bLoading && !txtDiscount.Text.Equals(fOriginalDiscount.ToString("P")))
			{
				m_bFormDirty = true;
				m_bUpdatePrice = true;
			}
		}

		/// <summary>
		/// Runs UpdatePricingThread through ASITBox.Show with a status message, then shows any
		/// errors the worker collected.
		/// </summary>
		private void UpdatePricing()
		{
			string sUpdateStatus = "Updating prices.";
			// The status text comes from configuration when it is non-empty; otherwise the default
			// text is used.
			if (m_oAppObject.AppConfig.OrderPricingUpdateMessage.Length > 0)
			{
				sUpdateStatus = m_oAppObject.AppConfig.OrderPricingUpdateMessage;
			}
			m_sbUpdateThread = new System.Text.StringBuilder();

			this.Cursor = Cursors.WaitCursor;
			ASITBox.Show(new System.Threading.Thread(new System.Threading.ThreadStart(UpdatePricingThread)), sUpdateStatus, this.Text);
			this.Cursor = Cursors.Default;

			// Display any errors as soon as they are trapped.
			if (m_sbUpdateThread.Length > 0)
			{
				MessageBox.Show(m_sbUpdateThread.ToString());
			}
		}

		/// <summary>
		/// Reprices each line against its configurator's latest data, updates its margin between
		/// the Before and After programming points, and stores the line back into the quote.
		/// </summary>
		private void UpdatePricingThread()
		{
			ConfiguratorStructList configList = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false);
			// The lookup table is passed to every CallConfigurator; Hashtable.Add throws if two
			// configurators share an ID.
			Hashtable htConfigurators = new Hashtable();
			foreach (ConfiguratorStruct configStruct in configList)
			{
				htConfigurators.Add(configStruct.ConfiguratorID, configStruct);
			}

			bool bResult = false;
			// With no configurators nothing is repriced and tiered promotion is skipped.
			if (configList.Count > 0)
			{
                bool bUseCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(m_Quote.ClientID);

				for (int iLine = 0; iLine < m_Quote.LineItemMasters.Count; iLine++)
				{
					clsLineItemMaster lineItemMaster = m_Quote.LineItemMasters[iLine];
					
					Guid configuratorID = lineItemMaster.GetConfiguratorIDForUpdates();
					Guid configuratorVersion = lineItemMaster.GetConfiguratorVersionForUpdates();
					
					// Only the first configurator whose ID matches the line is used. Lines with no
					// match are left unchanged.
					foreach(ConfiguratorStruct configStruct in configList)
					{
						if (configStruct.ConfiguratorID == configuratorID)
						{
							CallOldParadigm.CallConfigurator configurator = new CallOldParadigm.CallConfigurator(m_oAppObject.LocalDataAccess.GetVersionInfo(configuratorVersion), m_oAppObject, m_oProgrammingPoints, m_Quote, htConfigurators); 
							// The form's handle becomes the configurator's parent window.
							configurator.ParentWindowHandle = this.Handle;

							bResult = true;
							try
							{
								string sErrorString = "";
                                bResult = configurator.UpdatePKToLatest(ref lineItemMaster, ref sErrorString, true, m_oAppObject.AppConfig.UseCustomerListPrice, false, false);
                                WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters oBeforeUpdateMarginParameters = new WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters(WeltaRia.ProgrammingPoints.BeforeUpdateMarginParametersTypes.ORDER_PRICING, m_Quote, lineItemMaster, null, m_oAppObject);
                                m_oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
								m_oAppObject.UpdateMarginFromQuote(lineItemMaster, m_Quote, true, bUseCustomerListPriceCodes);
                                WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters oAfterUpdateMarginParameters = new WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters(WeltaRia.ProgrammingPoints.AfterUpdateMarginParametersTypes.ORDER_PRICING, m_Quote, lineItemMaster, null, m_oAppObject);
                                m_oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
							}
							catch (Exception ex)
							{
								bResult = false;
								m_oAppObject.ErrorLog.PostMessage(ex);
							}

							// A failure adds, e.g., "Error on line: 3" and leaves the configurator
							// search; the outer loop goes on with the next line.
							if (bResult == false)
							{
								string sErrorMessage = "Error on line: " + lineItemMaster.Number.ToString() + "\n";
								m_sbUpdateThread.Append(sErrorMessage);
								break;
							}
							else
							{
								// Only successfully updated lines are written back into the quote.
								m_Quote.EditLineItemMaster(lineItemMaster);
							}
							break;
						}
					}
				}
				// Tiered Promotion
				if (bResult == true)
				{
					UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_Quote, m_oAppObject, bUseCustomerListPriceCodes);
				}
			}
		}
 
 
		/// <summary>
		/// Groups the quote's lines by brand and applies tiered promotion pricing to each brand
		/// separately; the per-brand result is not used.
		/// </summary>
		private void UpdateMarginWithTieredPromotion(WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes)
		{
			Dictionary<int, LineItemMasterList> dLineItemMastersByBrand = oQuote.GetLineItemMastersByBrands();

			// loop through each brand
			foreach (int iBrandID in dLineItemMastersByBrand.Keys)
			{
				UpdateMarginWithTieredPromotion(oProgrammingPoints, oQuote, AppObject, bUseCustomerListPriceCodes, dLineItemMastersByBrand[iBrandID], iBrandID, false);
			}
		}

		/// <summary>
		/// Returns true if a tiered promotion changed the margin of at least one line in this
		/// brand.
		/// </summary>
		private bool UpdateMarginWithTieredPromotion(WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints, clsQuotation oQuote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool bUseCustomerListPriceCodes, LineItemMasterList oLineItemMasters, int iBrandID, bool bNeedToUpdateMarginWithoutTieredPromotion)
		{
			bool bTieredPromoUpdatedMargin = false;
			// Plain margin updates run first only when asked; the caller in this form always
			// passes false.
			if (bNeedToUpdateMarginWithoutTieredPromotion)
			{
				foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
				{
                    WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters oBeforeUpdateMarginParameters = new WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters(WeltaRia.ProgrammingPoints.BeforeUpdateMarginParametersTypes.ORDER_PRICING, oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
					AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes);
                    WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters oAfterUpdateMarginParameters = new WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters(WeltaRia.ProgrammingPoints.AfterUpdateMarginParametersTypes.ORDER_PRICING, oQuote, oLineItemMaster, null, AppObject);
                    oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
				}
			}

            WeltaRia.ProgrammingPoints.DoesTieredPricingExistForBrandParameters oDoesTieredPricingExistForBrandParameters = new WeltaRia.ProgrammingPoints.DoesTieredPricingExistForBrandParameters(oQuote, iBrandID);
            // Brands without tiered pricing are left as they are and return false.
            if (oProgrammingPoints.DoesTieredPricingExistForBrand(oDoesTieredPricingExistForBrandParameters))
			{
				BrandTotal oBrandTotal = oQuote.GetBrandTotal(iBrandID);

				// get the best tiered promotion
                WeltaRia.ProgrammingPoints.GetBestTieredPromotionParameters oGetBestTieredPromotionParameters = new WeltaRia.ProgrammingPoints.GetBestTieredPromotionParameters(AppObject, oQuote, iBrandID, oBrandTotal);
				// GetBestTieredPromotion returns whether a promotion was found and puts it in the
				// parameters' Results.
				if (oProgrammingPoints.GetBestTieredPromotion(oGetBestTieredPromotionParameters))
                {
                    CustomerPriceItem oBestPriceItem = oGetBestTieredPromotionParameters.Results.BestTieredPromotion;
                    // Per-line price items are built from the brand total and all quote lines,
                    // keyed by LineItemMasterID.
                    CustomerPriceItemDictionary oCustomerPriceItemsForLines = oBestPriceItem.BuildCustomerPriceItemsForLines(iBrandID, oBrandTotal, oQuote.LineItemMasters);
                    foreach (clsLineItemMaster oLineItemMaster in oLineItemMasters)
					{
                        
                        CustomerPriceItem oPriceItemToUse;
                        // Lines without their own entry use the best promotion item itself.
                        if (oCustomerPriceItemsForLines.ContainsKey(oLineItemMaster.LineItemMasterID))
                        {
                            oPriceItemToUse = oCustomerPriceItemsForLines[oLineItemMaster.LineItemMasterID];
                        }
                        else
                        {
                            oPriceItemToUse = oBestPriceItem;
                        }
						// create the update margin parameters used for the programming point
                        WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters oBeforeUpdateMarginParameters = new WeltaRia.ProgrammingPoints.BeforeUpdateMarginParameters(WeltaRia.ProgrammingPoints.BeforeUpdateMarginParametersTypes.ORDER_PRICING, oQuote, oLineItemMaster, null, AppObject, false, true);
                        oProgrammingPoints.BeforeUpdateMargin(oBeforeUpdateMarginParameters);
                        AppObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, true, bUseCustomerListPriceCodes, oPriceItemToUse);
						// create the update margin parameters used for the programming point
                        WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters oAfterUpdateMarginParameters = new WeltaRia.ProgrammingPoints.AfterUpdateMarginParameters(WeltaRia.ProgrammingPoints.AfterUpdateMarginParametersTypes.ORDER_PRICING, oQuote, oLineItemMaster, null, AppObject, true);
                        oProgrammingPoints.AfterUpdateMargin(oAfterUpdateMarginParameters);
						bTieredPromoUpdatedMargin = true;
					}
				}
			}
			
			return bTieredPromoUpdatedMargin;
		}

		#endregion

		#region UI Event Handlers

		/// <summary>
		/// Ticking price protection while the status is NonApplicable switches it to Applicable.
		/// Both changes mark the form dirty outside of loading.
		/// </summary>
		private void checkboxPriceProtection_CheckedChanged(object sender, System.EventArgs e)
		{
			if(!this.m_bLoading)
			{
                if (checkboxPriceProtection.Checked && (PriceProtectionStatuses)cboPriceProtectionStatus.SelectedItem == PriceProtectionStatuses.NonApplicable)
                {
                    this.cboPriceProtectionStatus.SelectedItem = PriceProtectionStatuses.Applicable;
                }

                m_bFormDirty = true;
			}

            // let user select the Status when only "price protection" check box is checked AND user is a manufacture AND have priviledge to calcualte
            if (this.checkboxPriceProtection.Checked == true && m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("PriceProtectionCalculation"))
            {
                this.cboPriceProtectionStatus.Enabled = true;
            }
            else
            {
                this.cboPriceProtectionStatus.Enabled = false;
            }
		}

        /// <summary>
        /// Any status change by the user marks the form dirty; the value itself is read in
        /// btnOk_Click.
        /// </summary>
        private void cboPriceProtectionStatus_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!this.m_bLoading)
            {
                m_bFormDirty = true;

            }
        }

		/// <summary>
		/// Shows the configured disclaimer text; the button is hidden when none exists.
		/// </summary>
		private void btnDevFundLegalDisclaimer_Click(object sender, System.EventArgs e)
		{
			ZALDETIABox.Show(m_oAppObject.AppConfig.DevFundCalculationDisclaimer, "Development Fund Discount Pricing");
		}

		/// <summary>
		/// Ticking makes sure a status of at least Applicable and a date are set, then recalculates
		/// the estimate. Unticking resets status, date and estimate.
		/// </summary>
		private void chkDevFund_CheckedChanged(object sender, System.EventArgs e)
		{
			if(!this.m_bLoading)
			{
				if (this.chkDevFund.Checked)
				{
					// With NonApplicable selected, ticking picks Applicable, sets today's date,
					// and lets only manufacturers change the status.
					if ((DevFundStatuses)this.cboDevFundStatus.SelectedItem == DevFundStatuses.NonApplicable || 
						this.cboDevFundStatus.SelectedIndex == -1)
					{
						this.cboDevFundStatus.SelectedItem = DevFundStatuses.Applicable;
						m_dtDevFundDate = System.DateTime.Today;
						this.txtDevFundDate.Text = m_dtDevFundDate.ToString("D");
						if (m_oAppObject.User.Manufacturer)
						{
							this.cboDevFundStatus.Enabled = true;
						}
					}
					
					string sError;
					// Same recalculation as in SetUpDevFundFields; an error text hides the
					// estimate and is shown to the user.
					m_decDevFundEst = DevelopmentFundDiscountPricingSettings.CalculateDevFundTotalCredit(m_oAppObject.AppConfig, m_Quote, out sError);
				
					if (string.IsNullOrEmpty(sError))
					{
						SetDevFundEstVisible(true);
					}
					else
					{
						ZALDETIABox.Show("There was an error updating the development fund discount pricing estimate." + Environment.NewLine + sError, "Order Pricing");
						SetDevFundEstVisible(false);
					}
				}
				else if (this.chkDevFund.Checked == false)
				{
					// Setting NonApplicable fires cboDevFundStatus_SelectedIndexChanged, which for
					// index 0 clears the checkbox again without raising a new change.
					this.cboDevFundStatus.SelectedItem = DevFundStatuses.NonApplicable;
					cboDevFundStatus.Enabled = false;
					this.cboDevFundStatus.SelectedItem = 0;

					// Clearing date and estimate means OK saves MinValue and zero for them.
					m_dtDevFundDate = DateTime.MinValue;
					this.txtDevFundDate.Text = "";
					m_decDevFundEst = 0.0M;

					this.UpdateDevFundEstLabelText();
					SetDevFundEstVisible(false);
				}
			}
			if (!m_bLoading)
			{
				m_bFormDirty = true;
			}
		}

		/// <summary>
		/// Index-based rules in Enum.GetValues order. Index 0 enables and unticks the checkbox,
		/// index 1 enables it, and any higher index disables it, so it cannot be unticked from
		/// there.
		/// </summary>
		private void cboDevFundStatus_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (this.cboDevFundStatus.SelectedIndex > 1)
			{
				this.chkDevFund.Enabled = false;
			}
			else if (this.cboDevFundStatus.SelectedIndex < 2)
			{
				this.chkDevFund.Enabled = true;
				if (this.cboDevFundStatus.SelectedIndex == 0)
				{
					this.chkDevFund.Checked = false;
				}
			}

			if (!m_bLoading)
			{
				m_bFormDirty = true;
			}
		}

		/// <summary>
		/// Opens the credit calculation dialog modally and always takes its DevFundEst, whatever
		/// button closed it; the form becomes dirty only if the amount changed.
		/// </summary>
		private void btnDevFundCalculate_Click(object sender, System.EventArgs e)
		{
			FormCreditCalculation frm = new FormCreditCalculation(m_oAppObject, m_gClientID, m_Quote, m_oProgrammingPoints);
			frm.ShowDialog(this);

			if (m_decDevFundEst != frm.DevFundEst)
			{
				m_bFormDirty = true;
			}
			this.m_decDevFundEst = frm.DevFundEst;

			UpdateDevFundEstLabelText();
		}

		/// <summary>
		/// Lets the companion label toggle the checkbox with a left click, but only while the
		/// checkbox is enabled.
		/// </summary>
		private void lblChkDevFund_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			if (e.Button == System.Windows.Forms.MouseButtons.Left)
			{
				if (this.chkDevFund.Enabled)
				{
					this.chkDevFund.Checked = !this.chkDevFund.Checked;
				}
			}
		}

		/// <summary>
		/// Clears the horizontal scroll range before turning on AutoScroll.
		/// </summary>
		private void FormOrderPricing_Load(object sender, System.EventArgs e)
		{
			this.HorizontalScroll.Maximum = 0;
			this.AutoScroll = true;
		}
		#endregion

		#region Windows Designer Generated Code
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only managed components are disposed, and only when called from Dispose.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormOrderPricing));
			this.panel1 = new System.Windows.Forms.Panel();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.txtBranchPaymentTerm = new System.Windows.Forms.TextBox();
			this.lblBranchPaymentTerm = new System.Windows.Forms.Label();
			this.txtTotalExtenedBAC = new System.Windows.Forms.TextBox();
			this.lblTotalExtenedBAC = new System.Windows.Forms.Label();
			this.panel2 = new System.Windows.Forms.Panel();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.txtDiscount = new System.Windows.Forms.TextBox();
			this.lblDiscount = new System.Windows.Forms.Label();
			this.txtSpecialRoutingCharge = new System.Windows.Forms.TextBox();
			this.lblSpecialRoutingCharge = new System.Windows.Forms.Label();
			this.panel3 = new System.Windows.Forms.Panel();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cboPriceProtectionStatus = new System.Windows.Forms.ComboBox();
            this.lblStatus = new System.Windows.Forms.Label();
			this.btnCalculateCredit = new System.Windows.Forms.Button();
			this.lblRegisteredDate = new System.Windows.Forms.Label();
			this.checkboxPriceProtection = new System.Windows.Forms.CheckBox();
			this.txtRegDate = new System.Windows.Forms.TextBox();
			this.panel4 = new System.Windows.Forms.Panel();
			this.btnDevFundLegalDisclaimer = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOk = new System.Windows.Forms.Button();
			this.pnlDevFund = new System.Windows.Forms.Panel();
			this.gbDevFund = new System.Windows.Forms.GroupBox();
			this.lblChkDevFund = new System.Windows.Forms.Label();
			this.lblDevFundEst = new System.Windows.Forms.Label();
			this.cboDevFundStatus = new System.Windows.Forms.ComboBox();
			this.lblDevFundStatus = new System.Windows.Forms.Label();
			this.btnDevFundCalculate = new System.Windows.Forms.Button();
			this.lblDevFundRegDate = new System.Windows.Forms.Label();
			this.chkDevFund = new System.Windows.Forms.CheckBox();
			this.txtDevFundDate = new System.Windows.Forms.TextBox();
			this.panel1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.panel2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.panel3.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.panel4.SuspendLayout();
			this.pnlDevFund.SuspendLayout();
			this.gbDevFund.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
            resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Controls.Add(this.groupBox2);
			this.panel1.Name = "panel1";
			// 
			// groupBox2
			// 
            resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Controls.Add(this.txtBranchPaymentTerm);
			this.groupBox2.Controls.Add(this.lblBranchPaymentTerm);
			this.groupBox2.Controls.Add(this.txtTotalExtenedBAC);
			this.groupBox2.Controls.Add(this.lblTotalExtenedBAC);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// txtBranchPaymentTerm
			// 
            resources.ApplyResources(this.txtBranchPaymentTerm, "txtBranchPaymentTerm");
			this.txtBranchPaymentTerm.BackColor = System.Drawing.SystemColors.Control;
			this.txtBranchPaymentTerm.Name = "txtBranchPaymentTerm";
			this.txtBranchPaymentTerm.ReadOnly = true;
			// 
			// lblBranchPaymentTerm
			// 
            resources.ApplyResources(this.lblBranchPaymentTerm, "lblBranchPaymentTerm");
			this.lblBranchPaymentTerm.Name = "lblBranchPaymentTerm";
			// 
			// txtTotalExtenedBAC
			// 
            resources.ApplyResources(this.txtTotalExtenedBAC, "txtTotalExtenedBAC");
			this.txtTotalExtenedBAC.BackColor = System.Drawing.SystemColors.Control;
			this.txtTotalExtenedBAC.Name = "txtTotalExtenedBAC";
			this.txtTotalExtenedBAC.ReadOnly = true;
			// 
			// lblTotalExtenedBAC
			// 
            resources.ApplyResources(this.lblTotalExtenedBAC, "lblTotalExtenedBAC");
			this.lblTotalExtenedBAC.Name = "lblTotalExtenedBAC";
			// 
			// panel2
			// 
            resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Controls.Add(this.groupBox3);
			this.panel2.Name = "panel2";
			// 
			// groupBox3
			// 
            resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Controls.Add(this.txtDiscount);
			this.groupBox3.Controls.Add(this.lblDiscount);
			this.groupBox3.Controls.Add(this.txtSpecialRoutingCharge);
			this.groupBox3.Controls.Add(this.lblSpecialRoutingCharge);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// txtDiscount
			// 
            resources.ApplyResources(this.txtDiscount, "txtDiscount");
			this.txtDiscount.Name = "txtDiscount";
			this.txtDiscount.TextChanged += new System.EventHandler(this.txtDiscount_TextChanged);
			this.txtDiscount.Validated += new System.EventHandler(this.txtDiscount_Validated);
			// 
			// lblDiscount
			// 
            resources.ApplyResources(this.lblDiscount, "lblDiscount");
			this.lblDiscount.Name = "lblDiscount";
			// 
			// txtSpecialRoutingCharge
			// 
            resources.ApplyResources(this.txtSpecialRoutingCharge, "txtSpecialRoutingCharge");
			this.txtSpecialRoutingCharge.Name = "txtSpecialRoutingCharge";
			this.txtSpecialRoutingCharge.ReadOnly = true;
			// 
			// lblSpecialRoutingCharge
			// 
            resources.ApplyResources(this.lblSpecialRoutingCharge, "lblSpecialRoutingCharge");
			this.lblSpecialRoutingCharge.Name = "lblSpecialRoutingCharge";
			// 
			// panel3
			// 
            resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Controls.Add(this.groupBox1);
			this.panel3.Name = "panel3";
			// 
			// groupBox1
			// 
            resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Controls.Add(this.cboPriceProtectionStatus);
            this.groupBox1.Controls.Add(this.lblStatus);
			this.groupBox1.Controls.Add(this.btnCalculateCredit);
			this.groupBox1.Controls.Add(this.lblRegisteredDate);
			this.groupBox1.Controls.Add(this.checkboxPriceProtection);
			this.groupBox1.Controls.Add(this.txtRegDate);
			this.groupBox1.ForeColor = System.Drawing.SystemColors.WindowText;
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// cboPriceProtectionStatus
			// 
            this.cboPriceProtectionStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboPriceProtectionStatus, "cboPriceProtectionStatus");
            this.cboPriceProtectionStatus.FormattingEnabled = true;
            this.cboPriceProtectionStatus.Name = "cboPriceProtectionStatus";
            this.cboPriceProtectionStatus.SelectedIndexChanged += new System.EventHandler(this.cboPriceProtectionStatus_SelectedIndexChanged);
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // btnCalculateCredit
            // 
            resources.ApplyResources(this.btnCalculateCredit, "btnCalculateCredit");
            this.btnCalculateCredit.Name = "btnCalculateCredit";
            this.btnCalculateCredit.UseVisualStyleBackColor = true;
            this.btnCalculateCredit.Click += new System.EventHandler(this.btnCalculateCredit_Click);
			// 
			// lblRegisteredDate
			// 
            resources.ApplyResources(this.lblRegisteredDate, "lblRegisteredDate");
			this.lblRegisteredDate.Name = "lblRegisteredDate";
			// 
			// checkboxPriceProtection
			// 
            resources.ApplyResources(this.checkboxPriceProtection, "checkboxPriceProtection");
            this.checkboxPriceProtection.Name = "checkboxPriceProtection";
            this.checkboxPriceProtection.UseVisualStyleBackColor = true;
            this.checkboxPriceProtection.CheckedChanged += new System.EventHandler(this.checkboxPriceProtection_CheckedChanged);
			// 
			// txtRegDate
			// 
            resources.ApplyResources(this.txtRegDate, "txtRegDate");
			this.txtRegDate.BackColor = System.Drawing.SystemColors.Control;
			this.txtRegDate.Name = "txtRegDate";
			this.txtRegDate.ReadOnly = true;
			// 
			// panel4
			// 
            resources.ApplyResources(this.panel4, "panel4");
			this.panel4.Controls.Add(this.btnDevFundLegalDisclaimer);
			this.panel4.Controls.Add(this.btnCancel);
			this.panel4.Controls.Add(this.btnOk);
			this.panel4.Name = "panel4";
			// 
			// btnDevFundLegalDisclaimer
			// 
            resources.ApplyResources(this.btnDevFundLegalDisclaimer, "btnDevFundLegalDisclaimer");
			this.btnDevFundLegalDisclaimer.Name = "btnDevFundLegalDisclaimer";
			this.btnDevFundLegalDisclaimer.UseVisualStyleBackColor = true;
			this.btnDevFundLegalDisclaimer.Click += new System.EventHandler(this.btnDevFundLegalDisclaimer_Click);
			// 
			// btnCancel
			// 
            resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOk
			// 
            resources.ApplyResources(this.btnOk, "btnOk");
			this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
			this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
			// 
			// pnlDevFund
			// 
            resources.ApplyResources(this.pnlDevFund, "pnlDevFund");
			this.pnlDevFund.Controls.Add(this.gbDevFund);
			this.pnlDevFund.Name = "pnlDevFund";
			// 
			// gbDevFund
			// 
            resources.ApplyResources(this.gbDevFund, "gbDevFund");
			this.gbDevFund.Controls.Add(this.lblChkDevFund);
			this.gbDevFund.Controls.Add(this.lblDevFundEst);
			this.gbDevFund.Controls.Add(this.cboDevFundStatus);
			this.gbDevFund.Controls.Add(this.lblDevFundStatus);
			this.gbDevFund.Controls.Add(this.btnDevFundCalculate);
			this.gbDevFund.Controls.Add(this.lblDevFundRegDate);
			this.gbDevFund.Controls.Add(this.chkDevFund);
			this.gbDevFund.Controls.Add(this.txtDevFundDate);
			this.gbDevFund.ForeColor = System.Drawing.SystemColors.WindowText;
			this.gbDevFund.Name = "gbDevFund";
			this.gbDevFund.TabStop = false;
			// 
			// lblChkDevFund
			// 
            resources.ApplyResources(this.lblChkDevFund, "lblChkDevFund");
			this.lblChkDevFund.Name = "lblChkDevFund";
			this.lblChkDevFund.MouseDown += new System.Windows.Forms.MouseEventHandler(this.lblChkDevFund_MouseDown);
			// 
			// lblDevFundEst
			// 
            resources.ApplyResources(this.lblDevFundEst, "lblDevFundEst");
			this.lblDevFundEst.Name = "lblDevFundEst";
			// 
			// cboDevFundStatus
			// 
            this.cboDevFundStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboDevFundStatus, "cboDevFundStatus");
			this.cboDevFundStatus.FormattingEnabled = true;
			this.cboDevFundStatus.Name = "cboDevFundStatus";
			this.cboDevFundStatus.SelectedIndexChanged += new System.EventHandler(this.cboDevFundStatus_SelectedIndexChanged);
			// 
			// lblDevFundStatus
			// 
            resources.ApplyResources(this.lblDevFundStatus, "lblDevFundStatus");
			this.lblDevFundStatus.Name = "lblDevFundStatus";
			// 
			// btnDevFundCalculate
			// 
            resources.ApplyResources(this.btnDevFundCalculate, "btnDevFundCalculate");
			this.btnDevFundCalculate.Name = "btnDevFundCalculate";
			this.btnDevFundCalculate.UseVisualStyleBackColor = true;
			this.btnDevFundCalculate.Click += new System.EventHandler(this.btnDevFundCalculate_Click);
			// 
			// lblDevFundRegDate
			// 
            resources.ApplyResources(this.lblDevFundRegDate, "lblDevFundRegDate");
			this.lblDevFundRegDate.Name = "lblDevFundRegDate";
			// 
			// chkDevFund
			// 
            resources.ApplyResources(this.chkDevFund, "chkDevFund");
			this.chkDevFund.Name = "chkDevFund";
			this.chkDevFund.UseVisualStyleBackColor = true;
			this.chkDevFund.CheckedChanged += new System.EventHandler(this.chkDevFund_CheckedChanged);
			// 
			// txtDevFundDate
			// 
            resources.ApplyResources(this.txtDevFundDate, "txtDevFundDate");
			this.txtDevFundDate.BackColor = System.Drawing.SystemColors.Control;
			this.txtDevFundDate.Name = "txtDevFundDate";
			this.txtDevFundDate.ReadOnly = true;
			// 
			// FormOrderPricing
			// 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlDevFund);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel4);
			this.Controls.Add(this.panel3);
			this.Controls.Add(this.panel1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormOrderPricing";
			this.ShowInTaskbar = false;
			this.Load += new System.EventHandler(this.FormOrderPricing_Load);
			this.panel1.ResumeLayout(false);
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.panel3.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.panel4.ResumeLayout(false);
			this.panel4.PerformLayout();
			this.pnlDevFund.ResumeLayout(false);
			this.gbDevFund.ResumeLayout(false);
			this.gbDevFund.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion
	}
}
