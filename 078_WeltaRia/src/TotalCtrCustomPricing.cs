/*
 * Read-only dialog showing a customer's custom-price totals: markup or discount, freight, labor,
 * sales tax and total cost. All values come from the struct passed to the constructor and are
 * shown as currency text. F1 opens a fixed help topic, and the OK button closes the form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    /// <summary>
    /// Shows the totals of a customer's custom price.
    /// </summary>
    public class TotalCtrCustomPricing : System.Windows.Forms.Form
    {
        #region Controls

        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.Label lblTotalMarkup;
        private System.Windows.Forms.TextBox txtTotalMarkup;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.TextBox txtTotalFreight;
        private System.Windows.Forms.Label lblTotalFreight;
        private System.Windows.Forms.TextBox txtTotalLabor;
        private System.Windows.Forms.Label lblTotalLabor;
        private System.Windows.Forms.TextBox txtTotalSalesTax;
        private System.Windows.Forms.Label lblTotalSalesTax;
        private System.Windows.Forms.TextBox txtTotalCost;
        private System.Windows.Forms.Label lblTotalCost;
        #endregion

        #region private variables

        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Help file and topic opened by the HelpProvider when the user presses F1 or clicks the
        /// help button.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Pricing_Totals_Sections.htm";

        #endregion

        /// <summary>
        /// Everything is filled in once here; the form keeps no reference to the struct, so later
        /// changes to the totals are not shown.
        /// </summary>
        public TotalCtrCustomPricing(DorroTo.LineItemControl.CtrCustomPrice stCtrCustomPrice, string sCustomerName)
        {
            InitializeComponent();
            // The help provider is created here, after InitializeComponent, so it is wired to this
            // form in code rather than by the designer.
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

            // When there is a discount, the markup row is reused: its box shows TotalDiscount and
            // its label is replaced with fixed English text; otherwise the designer's label and
            // TotalMarkup stay.
            if (stCtrCustomPrice.HasDiscount == true)
            {
                txtTotalMarkup.Text = stCtrCustomPrice.TotalDiscount.ToString("C");
                lblTotalMarkup.Text = "Total Discount:";
            }
            else
            {
                txtTotalMarkup.Text = stCtrCustomPrice.TotalMarkup.ToString("C");
            }

            // "C" formats in the current culture's currency, for example 1234.5 becomes $1,234.50
            // under en-US.
            txtTotalFreight.Text = stCtrCustomPrice.TotalFreightCharge.ToString("C");
            txtTotalLabor.Text = stCtrCustomPrice.TotalLaborCharge.ToString("C");
            txtTotalSalesTax.Text = stCtrCustomPrice.TotalSalesTax.ToString("C");

            txtTotalCost.Text = stCtrCustomPrice.TotalCost.ToString("C");

            // For customer "Acme" the title becomes "Total Acme Custom Price".
            this.Text = "Total " + sCustomerName + " Custom Price";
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
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TotalCtrCustomPricing));
            this.lblTotalMarkup = new System.Windows.Forms.Label();
            this.txtTotalMarkup = new System.Windows.Forms.TextBox();
            this.txtTotalFreight = new System.Windows.Forms.TextBox();
            this.lblTotalFreight = new System.Windows.Forms.Label();
            this.txtTotalLabor = new System.Windows.Forms.TextBox();
            this.lblTotalLabor = new System.Windows.Forms.Label();
            this.txtTotalSalesTax = new System.Windows.Forms.TextBox();
            this.lblTotalSalesTax = new System.Windows.Forms.Label();
            this.txtTotalCost = new System.Windows.Forms.TextBox();
            this.lblTotalCost = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblTotalMarkup
            // 
            resources.ApplyResources(this.lblTotalMarkup, "lblTotalMarkup");
            this.lblTotalMarkup.Name = "lblTotalMarkup";
            // 
            // txtTotalMarkup
            // 
            resources.ApplyResources(this.txtTotalMarkup, "txtTotalMarkup");
            this.txtTotalMarkup.Name = "txtTotalMarkup";
            this.txtTotalMarkup.ReadOnly = true;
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
            // txtTotalLabor
            // 
            resources.ApplyResources(this.txtTotalLabor, "txtTotalLabor");
            this.txtTotalLabor.Name = "txtTotalLabor";
            this.txtTotalLabor.ReadOnly = true;
            // 
            // lblTotalLabor
            // 
            resources.ApplyResources(this.lblTotalLabor, "lblTotalLabor");
            this.lblTotalLabor.Name = "lblTotalLabor";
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
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // TotalCtrCustomPricing
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtTotalCost);
            this.Controls.Add(this.lblTotalCost);
            this.Controls.Add(this.txtTotalSalesTax);
            this.Controls.Add(this.lblTotalSalesTax);
            this.Controls.Add(this.txtTotalLabor);
            this.Controls.Add(this.lblTotalLabor);
            this.Controls.Add(this.txtTotalFreight);
            this.Controls.Add(this.lblTotalFreight);
            this.Controls.Add(this.txtTotalMarkup);
            this.Controls.Add(this.lblTotalMarkup);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "TotalCtrCustomPricing";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #region Object Events
        /// <summary>
        /// With the control box hidden in InitializeComponent, this button is the form's on-screen
        /// way to close.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }
        #endregion
    }
}
