namespace ZALDETIA.StockUnitManagement
{
    partial class frmUpdateSKUs
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmUpdateSKUs));
            this.optUpdateSavedValues = new System.Windows.Forms.RadioButton();
            this.gbUpdateOptions = new System.Windows.Forms.GroupBox();
            this.chkSaveHashCodes = new System.Windows.Forms.CheckBox();
            this.chkSaveStandardPrices = new System.Windows.Forms.CheckBox();
            this.chkSaveUnitConfigurationXML = new System.Windows.Forms.CheckBox();
            this.chkSaveStandardDescriptions = new System.Windows.Forms.CheckBox();
            this.gbPKAndPricingVersion = new System.Windows.Forms.GroupBox();
            this.dtpEffectiveDate = new System.Windows.Forms.DateTimePicker();
            this.cboPKVersion = new System.Windows.Forms.ComboBox();
            this.lblEffectiveDate = new System.Windows.Forms.Label();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnRun = new System.Windows.Forms.Button();
            this.lblWhatDo = new System.Windows.Forms.Label();
            this.optCompareSaved = new System.Windows.Forms.RadioButton();
            this.optCompareTwoVersions = new System.Windows.Forms.RadioButton();
            this.gbCompareOptions = new System.Windows.Forms.GroupBox();
            this.chkCompareHashCodes = new System.Windows.Forms.CheckBox();
            this.chkCompareOverridePricing = new System.Windows.Forms.CheckBox();
            this.chkCompareStandardPrices = new System.Windows.Forms.CheckBox();
            this.chkCompareUnitConfig = new System.Windows.Forms.CheckBox();
            this.chkCompareStandardDescriptions = new System.Windows.Forms.CheckBox();
            this.gbPKAndPricingVersion2 = new System.Windows.Forms.GroupBox();
            this.dtpEffectiveDate2 = new System.Windows.Forms.DateTimePicker();
            this.cboPKVersion2 = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.gbUpdateOptions.SuspendLayout();
            this.gbPKAndPricingVersion.SuspendLayout();
            this.gbCompareOptions.SuspendLayout();
            this.gbPKAndPricingVersion2.SuspendLayout();
            this.SuspendLayout();
            // 
            // optUpdateSavedValues
            // 
            resources.ApplyResources(this.optUpdateSavedValues, "optUpdateSavedValues");
            this.optUpdateSavedValues.Checked = true;
            this.optUpdateSavedValues.Name = "optUpdateSavedValues";
            this.optUpdateSavedValues.TabStop = true;
            this.optUpdateSavedValues.UseVisualStyleBackColor = true;
            this.optUpdateSavedValues.CheckedChanged += new System.EventHandler(this.optUpdateSavedValues_CheckedChanged);
            // 
            // gbUpdateOptions
            // 
            this.gbUpdateOptions.Controls.Add(this.chkSaveHashCodes);
            this.gbUpdateOptions.Controls.Add(this.chkSaveStandardPrices);
            this.gbUpdateOptions.Controls.Add(this.chkSaveUnitConfigurationXML);
            this.gbUpdateOptions.Controls.Add(this.chkSaveStandardDescriptions);
            resources.ApplyResources(this.gbUpdateOptions, "gbUpdateOptions");
            this.gbUpdateOptions.Name = "gbUpdateOptions";
            this.gbUpdateOptions.TabStop = false;
            // 
            // chkSaveHashCodes
            // 
            resources.ApplyResources(this.chkSaveHashCodes, "chkSaveHashCodes");
            this.chkSaveHashCodes.Checked = true;
            this.chkSaveHashCodes.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSaveHashCodes.Name = "chkSaveHashCodes";
            this.chkSaveHashCodes.UseVisualStyleBackColor = true;
            // 
            // chkSaveStandardPrices
            // 
            resources.ApplyResources(this.chkSaveStandardPrices, "chkSaveStandardPrices");
            this.chkSaveStandardPrices.Checked = true;
            this.chkSaveStandardPrices.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSaveStandardPrices.Name = "chkSaveStandardPrices";
            this.chkSaveStandardPrices.UseVisualStyleBackColor = true;
            // 
            // chkSaveUnitConfigurationXML
            // 
            resources.ApplyResources(this.chkSaveUnitConfigurationXML, "chkSaveUnitConfigurationXML");
            this.chkSaveUnitConfigurationXML.Checked = true;
            this.chkSaveUnitConfigurationXML.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSaveUnitConfigurationXML.Name = "chkSaveUnitConfigurationXML";
            this.chkSaveUnitConfigurationXML.UseVisualStyleBackColor = true;
            // 
            // chkSaveStandardDescriptions
            // 
            resources.ApplyResources(this.chkSaveStandardDescriptions, "chkSaveStandardDescriptions");
            this.chkSaveStandardDescriptions.Checked = true;
            this.chkSaveStandardDescriptions.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSaveStandardDescriptions.Name = "chkSaveStandardDescriptions";
            this.chkSaveStandardDescriptions.UseVisualStyleBackColor = true;
            // 
            // gbPKAndPricingVersion
            // 
            this.gbPKAndPricingVersion.Controls.Add(this.dtpEffectiveDate);
            this.gbPKAndPricingVersion.Controls.Add(this.cboPKVersion);
            this.gbPKAndPricingVersion.Controls.Add(this.lblEffectiveDate);
            this.gbPKAndPricingVersion.Controls.Add(this.lblPKVersion);
            resources.ApplyResources(this.gbPKAndPricingVersion, "gbPKAndPricingVersion");
            this.gbPKAndPricingVersion.Name = "gbPKAndPricingVersion";
            this.gbPKAndPricingVersion.TabStop = false;
            // 
            // dtpEffectiveDate
            // 
            resources.ApplyResources(this.dtpEffectiveDate, "dtpEffectiveDate");
            this.dtpEffectiveDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpEffectiveDate.Name = "dtpEffectiveDate";
            // 
            // cboPKVersion
            // 
            resources.ApplyResources(this.cboPKVersion, "cboPKVersion");
            this.cboPKVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPKVersion.FormattingEnabled = true;
            this.cboPKVersion.Name = "cboPKVersion";
            // 
            // lblEffectiveDate
            // 
            resources.ApplyResources(this.lblEffectiveDate, "lblEffectiveDate");
            this.lblEffectiveDate.Name = "lblEffectiveDate";
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnRun
            // 
            resources.ApplyResources(this.btnRun, "btnRun");
            this.btnRun.Name = "btnRun";
            this.btnRun.UseVisualStyleBackColor = true;
            this.btnRun.Click += new System.EventHandler(this.btnRun_Click);
            // 
            // lblWhatDo
            // 
            resources.ApplyResources(this.lblWhatDo, "lblWhatDo");
            this.lblWhatDo.Name = "lblWhatDo";
            // 
            // optCompareSaved
            // 
            resources.ApplyResources(this.optCompareSaved, "optCompareSaved");
            this.optCompareSaved.Name = "optCompareSaved";
            this.optCompareSaved.UseVisualStyleBackColor = true;
            this.optCompareSaved.CheckedChanged += new System.EventHandler(this.optCompareSaved_CheckedChanged);
            // 
            // optCompareTwoVersions
            // 
            resources.ApplyResources(this.optCompareTwoVersions, "optCompareTwoVersions");
            this.optCompareTwoVersions.Name = "optCompareTwoVersions";
            this.optCompareTwoVersions.UseVisualStyleBackColor = true;
            this.optCompareTwoVersions.CheckedChanged += new System.EventHandler(this.optCompareTwoVersions_CheckedChanged);
            // 
            // gbCompareOptions
            // 
            this.gbCompareOptions.Controls.Add(this.chkCompareHashCodes);
            this.gbCompareOptions.Controls.Add(this.chkCompareOverridePricing);
            this.gbCompareOptions.Controls.Add(this.chkCompareStandardPrices);
            this.gbCompareOptions.Controls.Add(this.chkCompareUnitConfig);
            this.gbCompareOptions.Controls.Add(this.chkCompareStandardDescriptions);
            resources.ApplyResources(this.gbCompareOptions, "gbCompareOptions");
            this.gbCompareOptions.Name = "gbCompareOptions";
            this.gbCompareOptions.TabStop = false;
            // 
            // chkCompareHashCodes
            // 
            resources.ApplyResources(this.chkCompareHashCodes, "chkCompareHashCodes");
            this.chkCompareHashCodes.Checked = true;
            this.chkCompareHashCodes.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCompareHashCodes.Name = "chkCompareHashCodes";
            this.chkCompareHashCodes.UseVisualStyleBackColor = true;
            // 
            // chkCompareOverridePricing
            // 
            resources.ApplyResources(this.chkCompareOverridePricing, "chkCompareOverridePricing");
            this.chkCompareOverridePricing.Checked = true;
            this.chkCompareOverridePricing.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCompareOverridePricing.Name = "chkCompareOverridePricing";
            this.chkCompareOverridePricing.UseVisualStyleBackColor = true;
            // 
            // chkCompareStandardPrices
            // 
            resources.ApplyResources(this.chkCompareStandardPrices, "chkCompareStandardPrices");
            this.chkCompareStandardPrices.Checked = true;
            this.chkCompareStandardPrices.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCompareStandardPrices.Name = "chkCompareStandardPrices";
            this.chkCompareStandardPrices.UseVisualStyleBackColor = true;
            // 
            // chkCompareUnitConfig
            // 
            resources.ApplyResources(this.chkCompareUnitConfig, "chkCompareUnitConfig");
            this.chkCompareUnitConfig.Checked = true;
            this.chkCompareUnitConfig.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCompareUnitConfig.Name = "chkCompareUnitConfig";
            this.chkCompareUnitConfig.UseVisualStyleBackColor = true;
            // 
            // chkCompareStandardDescriptions
            // 
            resources.ApplyResources(this.chkCompareStandardDescriptions, "chkCompareStandardDescriptions");
            this.chkCompareStandardDescriptions.Checked = true;
            this.chkCompareStandardDescriptions.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCompareStandardDescriptions.Name = "chkCompareStandardDescriptions";
            this.chkCompareStandardDescriptions.UseVisualStyleBackColor = true;
            // 
            // gbPKAndPricingVersion2
            // 
            this.gbPKAndPricingVersion2.Controls.Add(this.dtpEffectiveDate2);
            this.gbPKAndPricingVersion2.Controls.Add(this.cboPKVersion2);
            this.gbPKAndPricingVersion2.Controls.Add(this.label1);
            this.gbPKAndPricingVersion2.Controls.Add(this.label2);
            resources.ApplyResources(this.gbPKAndPricingVersion2, "gbPKAndPricingVersion2");
            this.gbPKAndPricingVersion2.Name = "gbPKAndPricingVersion2";
            this.gbPKAndPricingVersion2.TabStop = false;
            // 
            // dtpEffectiveDate2
            // 
            resources.ApplyResources(this.dtpEffectiveDate2, "dtpEffectiveDate2");
            this.dtpEffectiveDate2.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpEffectiveDate2.Name = "dtpEffectiveDate2";
            // 
            // cboPKVersion2
            // 
            resources.ApplyResources(this.cboPKVersion2, "cboPKVersion2");
            this.cboPKVersion2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPKVersion2.FormattingEnabled = true;
            this.cboPKVersion2.Name = "cboPKVersion2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // frmUpdateSKUs
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.gbCompareOptions);
            this.Controls.Add(this.gbPKAndPricingVersion2);
            this.Controls.Add(this.optCompareTwoVersions);
            this.Controls.Add(this.optCompareSaved);
            this.Controls.Add(this.btnRun);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.gbPKAndPricingVersion);
            this.Controls.Add(this.gbUpdateOptions);
            this.Controls.Add(this.optUpdateSavedValues);
            this.Controls.Add(this.lblWhatDo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmUpdateSKUs";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.gbUpdateOptions.ResumeLayout(false);
            this.gbUpdateOptions.PerformLayout();
            this.gbPKAndPricingVersion.ResumeLayout(false);
            this.gbPKAndPricingVersion.PerformLayout();
            this.gbCompareOptions.ResumeLayout(false);
            this.gbCompareOptions.PerformLayout();
            this.gbPKAndPricingVersion2.ResumeLayout(false);
            this.gbPKAndPricingVersion2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.RadioButton optUpdateSavedValues;
        private System.Windows.Forms.GroupBox gbUpdateOptions;
        private System.Windows.Forms.CheckBox chkSaveUnitConfigurationXML;
        private System.Windows.Forms.CheckBox chkSaveStandardDescriptions;
        private System.Windows.Forms.GroupBox gbPKAndPricingVersion;
        private System.Windows.Forms.Label lblEffectiveDate;
        private System.Windows.Forms.DateTimePicker dtpEffectiveDate;
        private System.Windows.Forms.ComboBox cboPKVersion;
        private System.Windows.Forms.Label lblPKVersion;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnRun;
        private System.Windows.Forms.Label lblWhatDo;
        private System.Windows.Forms.CheckBox chkSaveStandardPrices;
        private System.Windows.Forms.RadioButton optCompareSaved;
        private System.Windows.Forms.RadioButton optCompareTwoVersions;
        private System.Windows.Forms.CheckBox chkSaveHashCodes;
        private System.Windows.Forms.GroupBox gbCompareOptions;
        private System.Windows.Forms.CheckBox chkCompareHashCodes;
        private System.Windows.Forms.CheckBox chkCompareOverridePricing;
        private System.Windows.Forms.CheckBox chkCompareStandardPrices;
        private System.Windows.Forms.CheckBox chkCompareUnitConfig;
        private System.Windows.Forms.CheckBox chkCompareStandardDescriptions;
        private System.Windows.Forms.GroupBox gbPKAndPricingVersion2;
        private System.Windows.Forms.DateTimePicker dtpEffectiveDate2;
        private System.Windows.Forms.ComboBox cboPKVersion2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
    }
}
