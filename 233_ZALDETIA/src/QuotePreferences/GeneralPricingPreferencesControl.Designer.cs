namespace ZALDETIA.QuotePreferences
{
    partial class GeneralPricingPreferencesControl
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GeneralPricingPreferencesControl));
            this.pnlPricingPreferences = new System.Windows.Forms.Panel();
            this.pnlMultiplier = new System.Windows.Forms.Panel();
            this.txtMultiplier = new System.Windows.Forms.TextBox();
            this.lblMultiplier = new System.Windows.Forms.Label();
            this.comboPricingType = new System.Windows.Forms.ComboBox();
            this.lblPricingType = new System.Windows.Forms.Label();
            this.comboLaborTaxable = new System.Windows.Forms.ComboBox();
            this.txtLaborAmt = new System.Windows.Forms.TextBox();
            this.txtLaborPct = new System.Windows.Forms.TextBox();
            this.lblLaborTaxable = new System.Windows.Forms.Label();
            this.lblLaborPercentage = new System.Windows.Forms.Label();
            this.lblLaborAmount = new System.Windows.Forms.Label();
            this.btnLoadTaxCode = new System.Windows.Forms.Button();
            this.pnlPricing = new System.Windows.Forms.Panel();
            this.lblMarkupPct = new System.Windows.Forms.Label();
            this.lblMarkupAmt = new System.Windows.Forms.Label();
            this.txtMarkupAmt = new System.Windows.Forms.TextBox();
            this.lblGMPct = new System.Windows.Forms.Label();
            this.txtMarkupPct = new System.Windows.Forms.TextBox();
            this.txtGMPct = new System.Windows.Forms.TextBox();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.txtTwoStepPct = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.lblTwoStepPct = new System.Windows.Forms.Label();
            this.lblFreightPct = new System.Windows.Forms.Label();
            this.txtTwoStepAmt = new System.Windows.Forms.TextBox();
            this.lblFreightAmt = new System.Windows.Forms.Label();
            this.lblTwoStepAmt = new System.Windows.Forms.Label();
            this.lblFreightTaxable = new System.Windows.Forms.Label();
            this.txtTax1 = new System.Windows.Forms.TextBox();
            this.comboFreightTaxable = new System.Windows.Forms.ComboBox();
            this.txtTax2 = new System.Windows.Forms.TextBox();
            this.txtFreightAmt = new System.Windows.Forms.TextBox();
            this.txtFreightPct = new System.Windows.Forms.TextBox();
            this.errorProviderPrefs = new System.Windows.Forms.ErrorProvider(this.components);
            this.pnlCustomPricingPreferences = new System.Windows.Forms.Panel();
            this.pnlPricingPreferences.SuspendLayout();
            this.pnlMultiplier.SuspendLayout();
            this.pnlPricing.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderPrefs)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlPricingPreferences
            // 
            this.pnlPricingPreferences.Controls.Add(this.pnlCustomPricingPreferences);
            this.pnlPricingPreferences.Controls.Add(this.pnlMultiplier);
            this.pnlPricingPreferences.Controls.Add(this.comboPricingType);
            this.pnlPricingPreferences.Controls.Add(this.lblPricingType);
            this.pnlPricingPreferences.Controls.Add(this.comboLaborTaxable);
            this.pnlPricingPreferences.Controls.Add(this.txtLaborAmt);
            this.pnlPricingPreferences.Controls.Add(this.txtLaborPct);
            this.pnlPricingPreferences.Controls.Add(this.lblLaborTaxable);
            this.pnlPricingPreferences.Controls.Add(this.lblLaborPercentage);
            this.pnlPricingPreferences.Controls.Add(this.lblLaborAmount);
            this.pnlPricingPreferences.Controls.Add(this.btnLoadTaxCode);
            this.pnlPricingPreferences.Controls.Add(this.pnlPricing);
            resources.ApplyResources(this.pnlPricingPreferences, "pnlPricingPreferences");
            this.pnlPricingPreferences.Name = "pnlPricingPreferences";
            // 
            // pnlMultiplier
            // 
            this.pnlMultiplier.Controls.Add(this.txtMultiplier);
            this.pnlMultiplier.Controls.Add(this.lblMultiplier);
            resources.ApplyResources(this.pnlMultiplier, "pnlMultiplier");
            this.pnlMultiplier.Name = "pnlMultiplier";
            // 
            // txtMultiplier
            // 
            resources.ApplyResources(this.txtMultiplier, "txtMultiplier");
            this.txtMultiplier.Name = "txtMultiplier";
            this.txtMultiplier.Leave += new System.EventHandler(this.txtMultiplier_Leave);
            // 
            // lblMultiplier
            // 
            resources.ApplyResources(this.lblMultiplier, "lblMultiplier");
            this.lblMultiplier.Name = "lblMultiplier";
            // 
            // comboPricingType
            // 
            this.comboPricingType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboPricingType, "comboPricingType");
            this.comboPricingType.Name = "comboPricingType";
            this.comboPricingType.SelectedIndexChanged += new System.EventHandler(this.comboPricingType_SelectedIndexChanged);
            // 
            // lblPricingType
            // 
            resources.ApplyResources(this.lblPricingType, "lblPricingType");
            this.lblPricingType.Name = "lblPricingType";
            // 
            // comboLaborTaxable
            // 
            this.comboLaborTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboLaborTaxable, "comboLaborTaxable");
            this.comboLaborTaxable.Name = "comboLaborTaxable";
            this.comboLaborTaxable.SelectedIndexChanged += new System.EventHandler(this.txtOrSelect_Changed);
            // 
            // txtLaborAmt
            // 
            resources.ApplyResources(this.txtLaborAmt, "txtLaborAmt");
            this.txtLaborAmt.Name = "txtLaborAmt";
            this.txtLaborAmt.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtLaborAmt.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // txtLaborPct
            // 
            resources.ApplyResources(this.txtLaborPct, "txtLaborPct");
            this.txtLaborPct.Name = "txtLaborPct";
            this.txtLaborPct.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtLaborPct.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // lblLaborTaxable
            // 
            resources.ApplyResources(this.lblLaborTaxable, "lblLaborTaxable");
            this.lblLaborTaxable.Name = "lblLaborTaxable";
            // 
            // lblLaborPercentage
            // 
            resources.ApplyResources(this.lblLaborPercentage, "lblLaborPercentage");
            this.lblLaborPercentage.Name = "lblLaborPercentage";
            // 
            // lblLaborAmount
            // 
            resources.ApplyResources(this.lblLaborAmount, "lblLaborAmount");
            this.lblLaborAmount.Name = "lblLaborAmount";
            // 
            // btnLoadTaxCode
            // 
            resources.ApplyResources(this.btnLoadTaxCode, "btnLoadTaxCode");
            this.btnLoadTaxCode.Name = "btnLoadTaxCode";
            this.btnLoadTaxCode.Click += new System.EventHandler(this.btnLoadTaxCode_Click);
            // 
            // pnlPricing
            // 
            this.pnlPricing.Controls.Add(this.lblMarkupPct);
            this.pnlPricing.Controls.Add(this.lblMarkupAmt);
            this.pnlPricing.Controls.Add(this.txtMarkupAmt);
            this.pnlPricing.Controls.Add(this.lblGMPct);
            this.pnlPricing.Controls.Add(this.txtMarkupPct);
            this.pnlPricing.Controls.Add(this.txtGMPct);
            this.pnlPricing.Controls.Add(this.lblTax1);
            this.pnlPricing.Controls.Add(this.txtTwoStepPct);
            this.pnlPricing.Controls.Add(this.lblTax2);
            this.pnlPricing.Controls.Add(this.lblTwoStepPct);
            this.pnlPricing.Controls.Add(this.lblFreightPct);
            this.pnlPricing.Controls.Add(this.txtTwoStepAmt);
            this.pnlPricing.Controls.Add(this.lblFreightAmt);
            this.pnlPricing.Controls.Add(this.lblTwoStepAmt);
            this.pnlPricing.Controls.Add(this.lblFreightTaxable);
            this.pnlPricing.Controls.Add(this.txtTax1);
            this.pnlPricing.Controls.Add(this.comboFreightTaxable);
            this.pnlPricing.Controls.Add(this.txtTax2);
            this.pnlPricing.Controls.Add(this.txtFreightAmt);
            this.pnlPricing.Controls.Add(this.txtFreightPct);
            resources.ApplyResources(this.pnlPricing, "pnlPricing");
            this.pnlPricing.Name = "pnlPricing";
            // 
            // lblMarkupPct
            // 
            resources.ApplyResources(this.lblMarkupPct, "lblMarkupPct");
            this.lblMarkupPct.Name = "lblMarkupPct";
            // 
            // lblMarkupAmt
            // 
            resources.ApplyResources(this.lblMarkupAmt, "lblMarkupAmt");
            this.lblMarkupAmt.Name = "lblMarkupAmt";
            // 
            // txtMarkupAmt
            // 
            resources.ApplyResources(this.txtMarkupAmt, "txtMarkupAmt");
            this.txtMarkupAmt.Name = "txtMarkupAmt";
            this.txtMarkupAmt.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtMarkupAmt.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // lblGMPct
            // 
            resources.ApplyResources(this.lblGMPct, "lblGMPct");
            this.lblGMPct.Name = "lblGMPct";
            // 
            // txtMarkupPct
            // 
            resources.ApplyResources(this.txtMarkupPct, "txtMarkupPct");
            this.txtMarkupPct.Name = "txtMarkupPct";
            this.txtMarkupPct.TextChanged += new System.EventHandler(this.txtMarkupPct_TextChanged);
            this.txtMarkupPct.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // txtGMPct
            // 
            resources.ApplyResources(this.txtGMPct, "txtGMPct");
            this.txtGMPct.Name = "txtGMPct";
            this.txtGMPct.TextChanged += new System.EventHandler(this.txtGMPct_TextChanged);
            this.txtGMPct.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // txtTwoStepPct
            // 
            resources.ApplyResources(this.txtTwoStepPct, "txtTwoStepPct");
            this.txtTwoStepPct.Name = "txtTwoStepPct";
            this.txtTwoStepPct.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtTwoStepPct.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // lblTwoStepPct
            // 
            resources.ApplyResources(this.lblTwoStepPct, "lblTwoStepPct");
            this.lblTwoStepPct.Name = "lblTwoStepPct";
            // 
            // lblFreightPct
            // 
            resources.ApplyResources(this.lblFreightPct, "lblFreightPct");
            this.lblFreightPct.Name = "lblFreightPct";
            // 
            // txtTwoStepAmt
            // 
            resources.ApplyResources(this.txtTwoStepAmt, "txtTwoStepAmt");
            this.txtTwoStepAmt.Name = "txtTwoStepAmt";
            this.txtTwoStepAmt.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtTwoStepAmt.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // lblFreightAmt
            // 
            resources.ApplyResources(this.lblFreightAmt, "lblFreightAmt");
            this.lblFreightAmt.Name = "lblFreightAmt";
            // 
            // lblTwoStepAmt
            // 
            resources.ApplyResources(this.lblTwoStepAmt, "lblTwoStepAmt");
            this.lblTwoStepAmt.Name = "lblTwoStepAmt";
            // 
            // lblFreightTaxable
            // 
            resources.ApplyResources(this.lblFreightTaxable, "lblFreightTaxable");
            this.lblFreightTaxable.Name = "lblFreightTaxable";
            // 
            // txtTax1
            // 
            resources.ApplyResources(this.txtTax1, "txtTax1");
            this.txtTax1.Name = "txtTax1";
            this.txtTax1.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtTax1.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyDoublePricing_Validating);
            // 
            // comboFreightTaxable
            // 
            this.comboFreightTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboFreightTaxable, "comboFreightTaxable");
            this.comboFreightTaxable.Name = "comboFreightTaxable";
            this.comboFreightTaxable.SelectedIndexChanged += new System.EventHandler(this.txtOrSelect_Changed);
            // 
            // txtTax2
            // 
            resources.ApplyResources(this.txtTax2, "txtTax2");
            this.txtTax2.Name = "txtTax2";
            this.txtTax2.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtTax2.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyDoublePricing_Validating);
            // 
            // txtFreightAmt
            // 
            resources.ApplyResources(this.txtFreightAmt, "txtFreightAmt");
            this.txtFreightAmt.Name = "txtFreightAmt";
            this.txtFreightAmt.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtFreightAmt.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // txtFreightPct
            // 
            resources.ApplyResources(this.txtFreightPct, "txtFreightPct");
            this.txtFreightPct.Name = "txtFreightPct";
            this.txtFreightPct.TextChanged += new System.EventHandler(this.txtOrSelect_Changed);
            this.txtFreightPct.Validating += new System.ComponentModel.CancelEventHandler(this.txtAnyFloatPricing_Validating);
            // 
            // errorProviderPrefs
            // 
            this.errorProviderPrefs.ContainerControl = this;
            // 
            // pnlCustomPricingPreferences
            // 
            resources.ApplyResources(this.pnlCustomPricingPreferences, "pnlCustomPricingPreferences");
            this.pnlCustomPricingPreferences.Name = "pnlCustomPricingPreferences";
            // 
            // GeneralPricingPreferencesControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlPricingPreferences);
            this.Name = "GeneralPricingPreferencesControl";
            this.pnlPricingPreferences.ResumeLayout(false);
            this.pnlPricingPreferences.PerformLayout();
            this.pnlMultiplier.ResumeLayout(false);
            this.pnlMultiplier.PerformLayout();
            this.pnlPricing.ResumeLayout(false);
            this.pnlPricing.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderPrefs)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel pnlPricingPreferences;
        private System.Windows.Forms.Panel pnlMultiplier;
        private System.Windows.Forms.TextBox txtMultiplier;
        private System.Windows.Forms.Label lblMultiplier;
        private System.Windows.Forms.ComboBox comboPricingType;
        private System.Windows.Forms.Label lblPricingType;
        private System.Windows.Forms.ComboBox comboLaborTaxable;
        private System.Windows.Forms.TextBox txtLaborAmt;
        private System.Windows.Forms.TextBox txtLaborPct;
        private System.Windows.Forms.Label lblLaborTaxable;
        private System.Windows.Forms.Label lblLaborPercentage;
        private System.Windows.Forms.Label lblLaborAmount;
        private System.Windows.Forms.Button btnLoadTaxCode;
        private System.Windows.Forms.Panel pnlPricing;
        private System.Windows.Forms.Label lblMarkupPct;
        private System.Windows.Forms.Label lblMarkupAmt;
        private System.Windows.Forms.TextBox txtMarkupAmt;
        private System.Windows.Forms.Label lblGMPct;
        private System.Windows.Forms.TextBox txtMarkupPct;
        private System.Windows.Forms.TextBox txtGMPct;
        private System.Windows.Forms.Label lblTax1;
        private System.Windows.Forms.TextBox txtTwoStepPct;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.Label lblTwoStepPct;
        private System.Windows.Forms.Label lblFreightPct;
        private System.Windows.Forms.TextBox txtTwoStepAmt;
        private System.Windows.Forms.Label lblFreightAmt;
        private System.Windows.Forms.Label lblTwoStepAmt;
        private System.Windows.Forms.Label lblFreightTaxable;
        private System.Windows.Forms.TextBox txtTax1;
        private System.Windows.Forms.ComboBox comboFreightTaxable;
        private System.Windows.Forms.TextBox txtTax2;
        private System.Windows.Forms.TextBox txtFreightAmt;
        private System.Windows.Forms.TextBox txtFreightPct;
        private System.Windows.Forms.ErrorProvider errorProviderPrefs;
        private System.Windows.Forms.Panel pnlCustomPricingPreferences;
    }
}
