/*
 * Read-only dialog showing a quote's customer discount totals split into line-item discounts,
 * charge discounts and the overall total. The constructor sets help, icon and title, stores the
 * quote and application object, then picks the first row's label from configuration and user
 * security before loading the three currency values from the quote's discount totals. The charge
 * figure is not read directly but derived by subtraction.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;

namespace WeltaRia
{
    /// <summary>
    /// Shows the customer discount totals of a quote.
    /// </summary>
    public class TotalCustomerQuoteDiscount : System.Windows.Forms.Form
    {
        #region Controls
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TextBox txtTotalDiscount;
        private System.Windows.Forms.Label lblTotalDiscount;
        private System.Windows.Forms.TextBox txtChargeDiscounts;
        private System.Windows.Forms.Label lblChargesDiscountTotal;
        private System.Windows.Forms.TextBox txtLineItemDiscounts;
        private System.Windows.Forms.Label lblLineAndSetupChargeDiscount;
        #endregion

        /// <summary>
        /// Help file and topic opened by F1 or the help button through the HelpProvider.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #region private variables
        /// <summary>
        /// Source of the discount totals read once by LoadData.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private System.ComponentModel.IContainer components = null;
        #endregion

        /// <summary>
        /// Quote and appObject must be non-null, since SetLabels and LoadData read them before the
        /// constructor returns.
        /// </summary>
        public TotalCustomerQuoteDiscount(System.Drawing.Icon icon, string title, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            //Let Windows know that the Help Button needs to be displayed.
            this.HelpButton = true;

            //Set the Help NameSpace.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            //Set the Keyword to get Help on.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            //Set the Help navigator to open to a Topic.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            //Turn on Help for this form
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            this.Text = title;

            // These fields are stored before SetLabels and LoadData run, because both methods read
            // them.
            this.m_oQuote = quote;
            this.m_oAppObject = appObject;

            SetLabels();
            LoadData();
        }

        /// <summary>
        /// Only the first row's label changes; the box beneath it always shows the same line-item
        /// total.
        /// </summary>
        private void SetLabels()
        {
            // Both conditions must hold: the setup charges tab is enabled in configuration and the
            // security check for hiding it returns false; either failing falls back to the plain
            // line-item label.
            if (m_oAppObject.AppConfig.ShowSetupChargesTab && m_oAppObject.User.ValidateSecurity("HideSetupChargesTab") == false)
            {
                this.lblLineAndSetupChargeDiscount.Text = CenterpointQuoteControlsResources.Strings.Lineitemandsetupchargediscounttotal;
            }
            else
            {
                this.lblLineAndSetupChargeDiscount.Text = CenterpointQuoteControlsResources.Strings.Lineitemdiscounttotal;
            }
        }

        /// <summary>
        /// Values use the current culture's currency format and are set once, so the form does not
        /// follow later quote changes.
        /// </summary>
        private void LoadData()
        {
            this.txtLineItemDiscounts.Text = this.m_oQuote.QuoteDiscountTotal.TotalCustomerDiscount.ToString("c");
            // Charge discounts are the total with charges minus the line-item total; for example,
            // 150.00 with charges and 120.00 for line items shows 30.00.
            this.txtChargeDiscounts.Text = (this.m_oQuote.QuoteDiscountTotal.TotalCustomerDiscountWithCharges - this.m_oQuote.QuoteDiscountTotal.TotalCustomerDiscount).ToString("c");
            this.txtTotalDiscount.Text = this.m_oQuote.QuoteDiscountTotal.TotalCustomerDiscountWithCharges.ToString("c");
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// The designer sets btnOK's DialogResult to OK, so a form opened with ShowDialog closes
        /// when it is clicked; with the control box hidden this is its on-screen way out.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TotalCustomerQuoteDiscount));
            this.btnOK = new System.Windows.Forms.Button();
            this.txtTotalDiscount = new System.Windows.Forms.TextBox();
            this.lblTotalDiscount = new System.Windows.Forms.Label();
            this.txtChargeDiscounts = new System.Windows.Forms.TextBox();
            this.lblChargesDiscountTotal = new System.Windows.Forms.Label();
            this.txtLineItemDiscounts = new System.Windows.Forms.TextBox();
            this.lblLineAndSetupChargeDiscount = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            // 
            // txtTotalDiscount
            // 
            resources.ApplyResources(this.txtTotalDiscount, "txtTotalDiscount");
            this.txtTotalDiscount.Name = "txtTotalDiscount";
            this.txtTotalDiscount.ReadOnly = true;
            // 
            // lblTotalDiscount
            // 
            resources.ApplyResources(this.lblTotalDiscount, "lblTotalDiscount");
            this.lblTotalDiscount.Name = "lblTotalDiscount";
            // 
            // txtChargeDiscounts
            // 
            resources.ApplyResources(this.txtChargeDiscounts, "txtChargeDiscounts");
            this.txtChargeDiscounts.Name = "txtChargeDiscounts";
            this.txtChargeDiscounts.ReadOnly = true;
            // 
            // lblChargesDiscountTotal
            // 
            resources.ApplyResources(this.lblChargesDiscountTotal, "lblChargesDiscountTotal");
            this.lblChargesDiscountTotal.Name = "lblChargesDiscountTotal";
            // 
            // txtLineItemDiscounts
            // 
            resources.ApplyResources(this.txtLineItemDiscounts, "txtLineItemDiscounts");
            this.txtLineItemDiscounts.Name = "txtLineItemDiscounts";
            this.txtLineItemDiscounts.ReadOnly = true;
            // 
            // lblLineAndSetupChargeDiscount 
            // 
            resources.ApplyResources(this.lblLineAndSetupChargeDiscount, "lblLineAndSetupChargeDiscount");
            this.lblLineAndSetupChargeDiscount.Name = "lblLineAndSetupChargeDiscount";
            // 
            // TotalCustomerQuoteDiscount
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtTotalDiscount);
            this.Controls.Add(this.lblTotalDiscount);
            this.Controls.Add(this.txtChargeDiscounts);
            this.Controls.Add(this.lblChargesDiscountTotal);
            this.Controls.Add(this.txtLineItemDiscounts);
            this.Controls.Add(this.lblLineAndSetupChargeDiscount);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "TotalCustomerQuoteDiscount";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
