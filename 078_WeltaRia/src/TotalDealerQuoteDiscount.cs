#region using
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.CenterpointQuoteControlsResources;
#endregion
namespace WeltaRia {
    /// <summary>
    /// Form to display the Total Dealer Quote Discount
    /// </summary>
    public class TotalDealerQuoteDiscount : Form {
        /// <summary>
        /// Help provider that will be used to provide context sensitive help on this control
        /// </summary>
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// Name of Help File
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// Topic this form is located at in the Help File
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Reference to Quote
        /// </summary>
        private clsQuotation m_oQuote;

        /// <summary>
        /// Reference to AppObject
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// <see cref="IContainer"/> that contains the <see cref="Component"/>s used by this class.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Button used to close form
        /// </summary>
        private System.Windows.Forms.Button btnOK;

        /// <summary>
        /// TextBox holding Total Dealer Discount (with charges)
        /// </summary>
        private System.Windows.Forms.TextBox txtTotalDiscount;

        /// <summary>
        /// Label of TextBox txtTotalDiscount
        /// </summary>
        private System.Windows.Forms.Label lblTotalDiscount;

        /// <summary>
        /// TextBox holding Charge Discount Total
        /// </summary>
        private System.Windows.Forms.TextBox txtChargeDiscounts;

        /// <summary>
        /// Label of TextBox txtChargeDiscounts
        /// </summary>
        private System.Windows.Forms.Label lblChargesDiscountTotal;

        /// <summary>
        /// Textbox holding Line Item Discounts
        /// </summary>
        private System.Windows.Forms.TextBox txtLineItemDiscounts;

        /// <summary>
        /// Label of TextBox txtLineItemDiscounts
        /// </summary>
        private System.Windows.Forms.Label lblLineAndSetupChargeDiscount;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="icon">Application Icon</param>
        /// <param name="quote">Current Quote</param>
        /// <param name="appObject">AppObject</param>
        public TotalDealerQuoteDiscount(Icon icon, clsQuotation quote, clsApplicationObject appObject) {
            // InitializeComponent has to run first, because SetLabels and LoadData below write to
            // the labels and text boxes it creates.
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            //Enable Help Button
            HelpButton = true;
            // The help file name plus a topic keyword with HelpNavigator.Topic make F1 open that
            // page of the compiled help file, not its index.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;
            m_oQuote = quote;
            m_oAppObject = appObject;

            // SetLabels and LoadData read m_oAppObject and m_oQuote, so both fields must be
            // assigned before these calls. A null quote or app object throws here, inside the
            // constructor.
            SetLabels();
            LoadData();
        }

        #region Form logic

        /// <summary>
        /// Sets the label according to the app prefs
        /// </summary>
        private void SetLabels() {
            // The shorter line-item label is used when the setup charges tab is turned off in
            // configuration, or when ValidateSecurity returns true for "HideSetupChargesTab". The
            // combined label appears only when the tab is on and that check is false.
            if (!m_oAppObject.AppConfig.ShowSetupChargesTab || m_oAppObject.User.ValidateSecurity("HideSetupChargesTab"))
                lblLineAndSetupChargeDiscount.Text = Strings.Lineitemdiscounttotal;
            else
                lblLineAndSetupChargeDiscount.Text = Strings.Lineitemandsetupchargediscounttotal;
        }

        /// <summary>
        /// Load data into form controls
        /// </summary>
        private void LoadData() {
            txtLineItemDiscounts.Text = m_oQuote.QuoteDiscountTotal.TotalDealerDiscount.ToString("c");
            // The charge discount is not stored; it is the total with charges minus the line item
            // total. For example, 150.00 - 120.00 gives 30.00. It is negative if the total with
            // charges is the smaller of the two. "c" formats with the current culture's currency.
            txtChargeDiscounts.Text = (m_oQuote.QuoteDiscountTotal.TotalDealerDiscountWithCharges - m_oQuote.QuoteDiscountTotal.TotalDealerDiscount).ToString("c");
            txtTotalDiscount.Text = m_oQuote.QuoteDiscountTotal.TotalDealerDiscountWithCharges.ToString("c");
        }
        #endregion
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
            // Components are released only on an explicit Dispose, not when called from the
            // finalizer.
            if (disposing) {
                if (components != null) {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }
        #endregion
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TotalDealerQuoteDiscount));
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
            // TotalDealerQuoteDiscount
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
            this.Name = "TotalDealerQuoteDiscount";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
