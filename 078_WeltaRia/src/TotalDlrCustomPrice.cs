#region using
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using DorroTo.LineItemControl;
#endregion
namespace WeltaRia {
    /// <summary>
    /// Form to display the Total Dealer Custom Mod Price
    /// </summary>
    public class TotalDlrCustomPrice : Form {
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
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Pricing_Totals_Sections.htm";

        /// <summary>
        /// Reference to AppObject
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// <see cref="Container"/> that contains the <see cref="Component"/>s used by this class.
        /// </summary>
        private Container components = null;

        /// <summary>
        /// Button to close form
        /// </summary>
        private Button btnOK;

        /// <summary>
        /// TextBox holding Total Cost
        /// </summary>
        private TextBox txtTotalCost;

        /// <summary>
        /// Label of TextBox txtTotalCost
        /// </summary>
        private Label lblTotalCost;

        /// <summary>
        /// Label of TextBox txtTotalMisc
        /// </summary>
        private Label lblTotalMisc;

        /// <summary>
        /// Label of TextBox txtTotalHandling
        /// </summary>
        private Label lblTotalLabor;

        /// <summary>
        /// TextBox holding Total Freight
        /// </summary>
        private TextBox txtTotalFreight;

        /// <summary>
        /// Label of TextBox txtTotalFreight
        /// </summary>
        private Label lblTotalFreight;

        /// <summary>
        /// Label of TextBox  txtTotalSalesTax
        /// </summary>
        private Label lblTotalSalesTax;

        /// <summary>
        /// TextBox holding Total Misc
        /// </summary>
        private TextBox txtTotalMisc;

        /// <summary>
        /// TextBox holding Total Handling
        /// </summary>
        private TextBox txtTotalHandling;

        /// <summary>
        /// TextBox holding Total Sales Tax
        /// </summary>
        private TextBox txtTotalSalesTax;

        /// <summary>
        /// TextBox holding Total Surtax
        /// </summary>
        private TextBox txtSurTax;

        /// <summary>
        /// Label of TextBox txtSurTax
        /// </summary>
        private Label lblSurTax;

        /// <summary>
        /// Panel containing Surtax
        /// </summary>
        private Panel pnlSurtax;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="DealerCustomPrice">Customer Price Information</param>
        /// <param name="sAlternateMiscName">Alt name for misc charges</param>
        /// <param name="oAppObject">AppObject</param>
        public TotalDlrCustomPrice(DlrCustomPrice DealerCustomPrice, string sAlternateMiscName, clsApplicationObject oAppObject) {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            //Enable Help Button
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            //Set up with the alternate names
            if (sAlternateMiscName.Length > 0) {
                lblTotalMisc.Text = lblTotalMisc.Text.Replace("Misc", sAlternateMiscName);
            }

            txtTotalFreight.Text = DealerCustomPrice.TotalFreightCharge.ToString("C");
            txtTotalHandling.Text = DealerCustomPrice.TotalHandlingCharge.ToString("C");
            txtTotalMisc.Text = DealerCustomPrice.TotalMiscCharge.ToString("C");
            // The two sales tax amounts are shown as one figure, for example 12.50 + 3.75 gives
            // 16.25.
            txtTotalSalesTax.Text = (DealerCustomPrice.TotalSalesTax1 + DealerCustomPrice.TotalSalesTax2).ToString("C");
            txtTotalCost.Text = DealerCustomPrice.TotalCost.ToString("C");
            // surtax charge is shown inside a panel
            txtSurTax.Text = DealerCustomPrice.TotalSurTax.ToString("C");
            // The surtax check and the caption below read m_oAppObject, so it must be assigned
            // before them.
            m_oAppObject = oAppObject;
            //IF this country doesn't have surTaxes exculed the control and move the other controls up a little
            if (!m_oAppObject.AppConfig.ShowSurTaxCharges) {
                pnlSurtax.Visible = false;
                lblTotalCost.Top -= pnlSurtax.Height;
                txtTotalCost.Top -= pnlSurtax.Height;
                btnOK.Top -= pnlSurtax.Height;
            }
            // This overwrites any caption from the resources, and the words around the configured
            // name are always English.
            this.Text = "Total " + m_oAppObject.AppConfig.SystemNameDealerPriceSingular + " Custom Price";
        }

        #region Events

        /// <summary>
        /// Close Form
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">EventArg</param>
        private void btnOK_Click(object sender, EventArgs e) {
            // btnOK is also the AcceptButton, so pressing Enter closes the form through this
            // handler too.
            Close();
        }
        #endregion
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing) {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TotalDlrCustomPrice));
            this.btnOK = new System.Windows.Forms.Button();
            this.txtTotalCost = new System.Windows.Forms.TextBox();
            this.lblTotalCost = new System.Windows.Forms.Label();
            this.txtTotalMisc = new System.Windows.Forms.TextBox();
            this.lblTotalMisc = new System.Windows.Forms.Label();
            this.txtTotalHandling = new System.Windows.Forms.TextBox();
            this.lblTotalLabor = new System.Windows.Forms.Label();
            this.txtTotalFreight = new System.Windows.Forms.TextBox();
            this.lblTotalFreight = new System.Windows.Forms.Label();
            this.txtTotalSalesTax = new System.Windows.Forms.TextBox();
            this.lblTotalSalesTax = new System.Windows.Forms.Label();
            this.txtSurTax = new System.Windows.Forms.TextBox();
            this.lblSurTax = new System.Windows.Forms.Label();
            this.pnlSurtax = new System.Windows.Forms.Panel();
            this.pnlSurtax.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // txtTotalCost
            // 
            resources.ApplyResources(this.txtTotalCost, "txtTotalCost");
            this.txtTotalCost.Name = "txtTotalCost";
            this.txtTotalCost.ReadOnly = true;
            // 
            // lblTotalCost
            // 
            resources.ApplyResources(this.lblTotalCost, "lblTotalCost");
            this.lblTotalCost.Name = "lblTotalCost";
            // 
            // txtTotalMisc
            // 
            resources.ApplyResources(this.txtTotalMisc, "txtTotalMisc");
            this.txtTotalMisc.Name = "txtTotalMisc";
            this.txtTotalMisc.ReadOnly = true;
            // 
            // lblTotalMisc
            // 
            resources.ApplyResources(this.lblTotalMisc, "lblTotalMisc");
            this.lblTotalMisc.Name = "lblTotalMisc";
            // 
            // txtTotalHandling
            // 
            resources.ApplyResources(this.txtTotalHandling, "txtTotalHandling");
            this.txtTotalHandling.Name = "txtTotalHandling";
            this.txtTotalHandling.ReadOnly = true;
            // 
            // lblTotalLabor
            // 
            resources.ApplyResources(this.lblTotalLabor, "lblTotalLabor");
            this.lblTotalLabor.Name = "lblTotalLabor";
            // 
            // txtTotalFreight
            // 
            resources.ApplyResources(this.txtTotalFreight, "txtTotalFreight");
            this.txtTotalFreight.Name = "txtTotalFreight";
            this.txtTotalFreight.ReadOnly = true;
            // 
            // lblTotalFreight
            // 
            resources.ApplyResources(this.lblTotalFreight, "lblTotalFreight");
            this.lblTotalFreight.Name = "lblTotalFreight";
            // 
            // txtTotalSalesTax
            // 
            resources.ApplyResources(this.txtTotalSalesTax, "txtTotalSalesTax");
            this.txtTotalSalesTax.Name = "txtTotalSalesTax";
            this.txtTotalSalesTax.ReadOnly = true;
            // 
            // lblTotalSalesTax
            // 
            resources.ApplyResources(this.lblTotalSalesTax, "lblTotalSalesTax");
            this.lblTotalSalesTax.Name = "lblTotalSalesTax";
            // 
            // txtSurTax
            // 
            resources.ApplyResources(this.txtSurTax, "txtSurTax");
            this.txtSurTax.Name = "txtSurTax";
            this.txtSurTax.ReadOnly = true;
            // 
            // lblSurTax
            // 
            resources.ApplyResources(this.lblSurTax, "lblSurTax");
            this.lblSurTax.Name = "lblSurTax";
            // 
            // pnlSurtax
            // 
            this.pnlSurtax.Controls.Add(this.txtSurTax);
            this.pnlSurtax.Controls.Add(this.lblSurTax);
            resources.ApplyResources(this.pnlSurtax, "pnlSurtax");
            this.pnlSurtax.Name = "pnlSurtax";
            // 
            // TotalDlrCustomPrice
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.pnlSurtax);
            this.Controls.Add(this.txtTotalSalesTax);
            this.Controls.Add(this.lblTotalSalesTax);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtTotalCost);
            this.Controls.Add(this.lblTotalCost);
            this.Controls.Add(this.txtTotalMisc);
            this.Controls.Add(this.lblTotalMisc);
            this.Controls.Add(this.txtTotalHandling);
            this.Controls.Add(this.lblTotalLabor);
            this.Controls.Add(this.txtTotalFreight);
            this.Controls.Add(this.lblTotalFreight);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "TotalDlrCustomPrice";
            this.pnlSurtax.ResumeLayout(false);
            this.pnlSurtax.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }    
}
