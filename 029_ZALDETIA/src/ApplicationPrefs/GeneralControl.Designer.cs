namespace ZALDETIA.ApplicationPrefs
{
    partial class GeneralControl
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GeneralControl));
            this.pnlPerformActionInBackground = new System.Windows.Forms.Panel();
            this.grpPerformActionInBackground = new System.Windows.Forms.GroupBox();
            this.pnlSaveQuoteBackgroundOption = new System.Windows.Forms.Panel();
            this.lblSaveQuote = new System.Windows.Forms.Label();
            this.cboSaveQuoteBackgroundOption = new System.Windows.Forms.ComboBox();
            this.pnlOrderQuoteBackgroundOption = new System.Windows.Forms.Panel();
            this.lblOrderQuote = new System.Windows.Forms.Label();
            this.cboOrderQuoteBackgroundOption = new System.Windows.Forms.ComboBox();
            this.pnlDefaultInvoiceReport = new System.Windows.Forms.Panel();
            this.lblDefaultInvoiceReport = new System.Windows.Forms.Label();
            this.comboInvoiceReport = new System.Windows.Forms.ComboBox();
            this.panelMain = new System.Windows.Forms.Panel();
            this.txtOpenQuoteLimit = new System.Windows.Forms.TextBox();
            this.lblQuoteLimit = new System.Windows.Forms.Label();
            this.cbImagePPI = new System.Windows.Forms.ComboBox();
            this.lblImagePPI = new System.Windows.Forms.Label();
            this.comboDPRating = new System.Windows.Forms.ComboBox();
            this.lblCalculateDPRatings = new System.Windows.Forms.Label();
            this.textBoxResHeight = new System.Windows.Forms.TextBox();
            this.lblImageResolutionHeight = new System.Windows.Forms.Label();
            this.textBoxResWidth = new System.Windows.Forms.TextBox();
            this.lblImageResolutionWidth = new System.Windows.Forms.Label();
            this.comboMeasurmentDisplay = new System.Windows.Forms.ComboBox();
            this.lblMeasurementDisplay = new System.Windows.Forms.Label();
            this.pnlCheckUpdates = new System.Windows.Forms.Panel();
            this.chkCheckForUpdates = new System.Windows.Forms.CheckBox();
            this.pnlProjectTree = new System.Windows.Forms.Panel();
            this.cboOrderProjectTree = new System.Windows.Forms.ComboBox();
            this.lblOrderProjectTree = new System.Windows.Forms.Label();
            this.txtProjectTreeFilterOverride = new System.Windows.Forms.TextBox();
            this.lblProjectTreeLimit = new System.Windows.Forms.Label();
            this.pnlLanguageSelect = new System.Windows.Forms.Panel();
            this.gbxLanguageSelect = new System.Windows.Forms.GroupBox();
            this.lblLanguageSelectWarning = new System.Windows.Forms.Label();
            this.btnManageLanguages = new System.Windows.Forms.Button();
            this.cboLanguage = new System.Windows.Forms.ComboBox();
            this.gbxOrderIntegration = new System.Windows.Forms.GroupBox();
            this.btnOrderIntegrationPath = new System.Windows.Forms.Button();
            this.chkAutoRunIntegrationOnOrder = new System.Windows.Forms.CheckBox();
            this.txtOrderIntegrationOutputPath = new System.Windows.Forms.TextBox();
            this.lblOutputPath = new System.Windows.Forms.Label();
            this.pnlPerformActionInBackground.SuspendLayout();
            this.grpPerformActionInBackground.SuspendLayout();
            this.pnlSaveQuoteBackgroundOption.SuspendLayout();
            this.pnlOrderQuoteBackgroundOption.SuspendLayout();
            this.pnlDefaultInvoiceReport.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.pnlCheckUpdates.SuspendLayout();
            this.pnlProjectTree.SuspendLayout();
            this.pnlLanguageSelect.SuspendLayout();
            this.gbxLanguageSelect.SuspendLayout();
            this.gbxOrderIntegration.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPerformActionInBackground
            // 
            this.pnlPerformActionInBackground.Controls.Add(this.grpPerformActionInBackground);
            resources.ApplyResources(this.pnlPerformActionInBackground, "pnlPerformActionInBackground");
            this.pnlPerformActionInBackground.Name = "pnlPerformActionInBackground";
            // 
            // grpPerformActionInBackground
            // 
            this.grpPerformActionInBackground.Controls.Add(this.pnlSaveQuoteBackgroundOption);
            this.grpPerformActionInBackground.Controls.Add(this.pnlOrderQuoteBackgroundOption);
            resources.ApplyResources(this.grpPerformActionInBackground, "grpPerformActionInBackground");
            this.grpPerformActionInBackground.Name = "grpPerformActionInBackground";
            this.grpPerformActionInBackground.TabStop = false;
            // 
            // pnlSaveQuoteBackgroundOption
            // 
            this.pnlSaveQuoteBackgroundOption.Controls.Add(this.lblSaveQuote);
            this.pnlSaveQuoteBackgroundOption.Controls.Add(this.cboSaveQuoteBackgroundOption);
            resources.ApplyResources(this.pnlSaveQuoteBackgroundOption, "pnlSaveQuoteBackgroundOption");
            this.pnlSaveQuoteBackgroundOption.Name = "pnlSaveQuoteBackgroundOption";
            // 
            // lblSaveQuote
            // 
            resources.ApplyResources(this.lblSaveQuote, "lblSaveQuote");
            this.lblSaveQuote.Name = "lblSaveQuote";
            // 
            // cboSaveQuoteBackgroundOption
            // 
            this.cboSaveQuoteBackgroundOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSaveQuoteBackgroundOption.Items.AddRange(new object[] {
            resources.GetString("cboSaveQuoteBackgroundOption.Items"),
            resources.GetString("cboSaveQuoteBackgroundOption.Items1"),
            resources.GetString("cboSaveQuoteBackgroundOption.Items2")});
            resources.ApplyResources(this.cboSaveQuoteBackgroundOption, "cboSaveQuoteBackgroundOption");
            this.cboSaveQuoteBackgroundOption.Name = "cboSaveQuoteBackgroundOption";
            // 
            // pnlOrderQuoteBackgroundOption
            // 
            this.pnlOrderQuoteBackgroundOption.Controls.Add(this.lblOrderQuote);
            this.pnlOrderQuoteBackgroundOption.Controls.Add(this.cboOrderQuoteBackgroundOption);
            resources.ApplyResources(this.pnlOrderQuoteBackgroundOption, "pnlOrderQuoteBackgroundOption");
            this.pnlOrderQuoteBackgroundOption.Name = "pnlOrderQuoteBackgroundOption";
            // 
            // lblOrderQuote
            // 
            resources.ApplyResources(this.lblOrderQuote, "lblOrderQuote");
            this.lblOrderQuote.Name = "lblOrderQuote";
            // 
            // cboOrderQuoteBackgroundOption
            // 
            this.cboOrderQuoteBackgroundOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboOrderQuoteBackgroundOption.Items.AddRange(new object[] {
            resources.GetString("cboOrderQuoteBackgroundOption.Items"),
            resources.GetString("cboOrderQuoteBackgroundOption.Items1"),
            resources.GetString("cboOrderQuoteBackgroundOption.Items2")});
            resources.ApplyResources(this.cboOrderQuoteBackgroundOption, "cboOrderQuoteBackgroundOption");
            this.cboOrderQuoteBackgroundOption.Name = "cboOrderQuoteBackgroundOption";
            // 
            // pnlDefaultInvoiceReport
            // 
            this.pnlDefaultInvoiceReport.Controls.Add(this.lblDefaultInvoiceReport);
            this.pnlDefaultInvoiceReport.Controls.Add(this.comboInvoiceReport);
            resources.ApplyResources(this.pnlDefaultInvoiceReport, "pnlDefaultInvoiceReport");
            this.pnlDefaultInvoiceReport.Name = "pnlDefaultInvoiceReport";
            // 
            // lblDefaultInvoiceReport
            // 
            resources.ApplyResources(this.lblDefaultInvoiceReport, "lblDefaultInvoiceReport");
            this.lblDefaultInvoiceReport.Name = "lblDefaultInvoiceReport";
            // 
            // comboInvoiceReport
            // 
            this.comboInvoiceReport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboInvoiceReport.FormattingEnabled = true;
            resources.ApplyResources(this.comboInvoiceReport, "comboInvoiceReport");
            this.comboInvoiceReport.Name = "comboInvoiceReport";
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.txtOpenQuoteLimit);
            this.panelMain.Controls.Add(this.lblQuoteLimit);
            this.panelMain.Controls.Add(this.cbImagePPI);
            this.panelMain.Controls.Add(this.lblImagePPI);
            this.panelMain.Controls.Add(this.comboDPRating);
            this.panelMain.Controls.Add(this.lblCalculateDPRatings);
            this.panelMain.Controls.Add(this.textBoxResHeight);
            this.panelMain.Controls.Add(this.lblImageResolutionHeight);
            this.panelMain.Controls.Add(this.textBoxResWidth);
            this.panelMain.Controls.Add(this.lblImageResolutionWidth);
            this.panelMain.Controls.Add(this.comboMeasurmentDisplay);
            this.panelMain.Controls.Add(this.lblMeasurementDisplay);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // txtOpenQuoteLimit
            // 
            resources.ApplyResources(this.txtOpenQuoteLimit, "txtOpenQuoteLimit");
            this.txtOpenQuoteLimit.Name = "txtOpenQuoteLimit";
            // 
            // lblQuoteLimit
            // 
            resources.ApplyResources(this.lblQuoteLimit, "lblQuoteLimit");
            this.lblQuoteLimit.Name = "lblQuoteLimit";
            // 
            // cbImagePPI
            // 
            this.cbImagePPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbImagePPI.FormattingEnabled = true;
            this.cbImagePPI.Items.AddRange(new object[] {
            resources.GetString("cbImagePPI.Items"),
            resources.GetString("cbImagePPI.Items1")});
            resources.ApplyResources(this.cbImagePPI, "cbImagePPI");
            this.cbImagePPI.Name = "cbImagePPI";
            // 
            // lblImagePPI
            // 
            resources.ApplyResources(this.lblImagePPI, "lblImagePPI");
            this.lblImagePPI.Name = "lblImagePPI";
            // 
            // comboDPRating
            // 
            this.comboDPRating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboDPRating, "comboDPRating");
            this.comboDPRating.Name = "comboDPRating";
            // 
            // lblCalculateDPRatings
            // 
            resources.ApplyResources(this.lblCalculateDPRatings, "lblCalculateDPRatings");
            this.lblCalculateDPRatings.Name = "lblCalculateDPRatings";
            // 
            // textBoxResHeight
            // 
            resources.ApplyResources(this.textBoxResHeight, "textBoxResHeight");
            this.textBoxResHeight.Name = "textBoxResHeight";
            // 
            // lblImageResolutionHeight
            // 
            resources.ApplyResources(this.lblImageResolutionHeight, "lblImageResolutionHeight");
            this.lblImageResolutionHeight.Name = "lblImageResolutionHeight";
            // 
            // textBoxResWidth
            // 
            resources.ApplyResources(this.textBoxResWidth, "textBoxResWidth");
            this.textBoxResWidth.Name = "textBoxResWidth";
            // 
            // lblImageResolutionWidth
            // 
            resources.ApplyResources(this.lblImageResolutionWidth, "lblImageResolutionWidth");
            this.lblImageResolutionWidth.Name = "lblImageResolutionWidth";
            // 
            // comboMeasurmentDisplay
            // 
            this.comboMeasurmentDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboMeasurmentDisplay, "comboMeasurmentDisplay");
            this.comboMeasurmentDisplay.Name = "comboMeasurmentDisplay";
            // 
            // lblMeasurementDisplay
            // 
            resources.ApplyResources(this.lblMeasurementDisplay, "lblMeasurementDisplay");
            this.lblMeasurementDisplay.Name = "lblMeasurementDisplay";
            // 
            // pnlCheckUpdates
            // 
            this.pnlCheckUpdates.Controls.Add(this.chkCheckForUpdates);
            resources.ApplyResources(this.pnlCheckUpdates, "pnlCheckUpdates");
            this.pnlCheckUpdates.Name = "pnlCheckUpdates";
            // 
            // chkCheckForUpdates
            // 
            resources.ApplyResources(this.chkCheckForUpdates, "chkCheckForUpdates");
            this.chkCheckForUpdates.Name = "chkCheckForUpdates";
            this.chkCheckForUpdates.UseVisualStyleBackColor = true;
            // 
            // pnlProjectTree
            // 
            this.pnlProjectTree.Controls.Add(this.cboOrderProjectTree);
            this.pnlProjectTree.Controls.Add(this.lblOrderProjectTree);
            this.pnlProjectTree.Controls.Add(this.txtProjectTreeFilterOverride);
            this.pnlProjectTree.Controls.Add(this.lblProjectTreeLimit);
            resources.ApplyResources(this.pnlProjectTree, "pnlProjectTree");
            this.pnlProjectTree.Name = "pnlProjectTree";
            // 
            // cboOrderProjectTree
            // 
            this.cboOrderProjectTree.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboOrderProjectTree.FormattingEnabled = true;
            resources.ApplyResources(this.cboOrderProjectTree, "cboOrderProjectTree");
            this.cboOrderProjectTree.Name = "cboOrderProjectTree";
            // 
            // lblOrderProjectTree
            // 
            resources.ApplyResources(this.lblOrderProjectTree, "lblOrderProjectTree");
            this.lblOrderProjectTree.Name = "lblOrderProjectTree";
            // 
            // txtProjectTreeFilterOverride
            // 
            resources.ApplyResources(this.txtProjectTreeFilterOverride, "txtProjectTreeFilterOverride");
            this.txtProjectTreeFilterOverride.Name = "txtProjectTreeFilterOverride";
            this.txtProjectTreeFilterOverride.Validating += new System.ComponentModel.CancelEventHandler(this.txtProjectTreeFilterOveride_Validating);
            // 
            // lblProjectTreeLimit
            // 
            resources.ApplyResources(this.lblProjectTreeLimit, "lblProjectTreeLimit");
            this.lblProjectTreeLimit.Name = "lblProjectTreeLimit";
            // 
            // pnlLanguageSelect
            // 
            this.pnlLanguageSelect.Controls.Add(this.gbxLanguageSelect);
            resources.ApplyResources(this.pnlLanguageSelect, "pnlLanguageSelect");
            this.pnlLanguageSelect.Name = "pnlLanguageSelect";
            // 
            // gbxLanguageSelect
            // 
            this.gbxLanguageSelect.Controls.Add(this.lblLanguageSelectWarning);
            this.gbxLanguageSelect.Controls.Add(this.btnManageLanguages);
            this.gbxLanguageSelect.Controls.Add(this.cboLanguage);
            resources.ApplyResources(this.gbxLanguageSelect, "gbxLanguageSelect");
            this.gbxLanguageSelect.Name = "gbxLanguageSelect";
            this.gbxLanguageSelect.TabStop = false;
            // 
            // lblLanguageSelectWarning
            // 
            resources.ApplyResources(this.lblLanguageSelectWarning, "lblLanguageSelectWarning");
            this.lblLanguageSelectWarning.Name = "lblLanguageSelectWarning";
            // 
            // btnManageLanguages
            // 
            resources.ApplyResources(this.btnManageLanguages, "btnManageLanguages");
            this.btnManageLanguages.Name = "btnManageLanguages";
            this.btnManageLanguages.UseVisualStyleBackColor = true;
            this.btnManageLanguages.Click += new System.EventHandler(this.btnManageLanguages_Click);
            // 
            // cboLanguage
            // 
            this.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLanguage.FormattingEnabled = true;
            resources.ApplyResources(this.cboLanguage, "cboLanguage");
            this.cboLanguage.Name = "cboLanguage";
            // 
            // gbxOrderIntegration
            // 
            this.gbxOrderIntegration.Controls.Add(this.btnOrderIntegrationPath);
            this.gbxOrderIntegration.Controls.Add(this.chkAutoRunIntegrationOnOrder);
            this.gbxOrderIntegration.Controls.Add(this.txtOrderIntegrationOutputPath);
            this.gbxOrderIntegration.Controls.Add(this.lblOutputPath);
            resources.ApplyResources(this.gbxOrderIntegration, "gbxOrderIntegration");
            this.gbxOrderIntegration.Name = "gbxOrderIntegration";
            this.gbxOrderIntegration.TabStop = false;
            // 
            // btnOrderIntegrationPath
            // 
            resources.ApplyResources(this.btnOrderIntegrationPath, "btnOrderIntegrationPath");
            this.btnOrderIntegrationPath.Name = "btnOrderIntegrationPath";
            this.btnOrderIntegrationPath.UseVisualStyleBackColor = true;
            this.btnOrderIntegrationPath.Click += new System.EventHandler(this.btnOrderIntegrationPath_Click);
            // 
            // chkAutoRunIntegrationOnOrder
            // 
            resources.ApplyResources(this.chkAutoRunIntegrationOnOrder, "chkAutoRunIntegrationOnOrder");
            this.chkAutoRunIntegrationOnOrder.Name = "chkAutoRunIntegrationOnOrder";
            this.chkAutoRunIntegrationOnOrder.UseVisualStyleBackColor = true;
            // 
            // txtOrderIntegrationOutputPath
            // 
            resources.ApplyResources(this.txtOrderIntegrationOutputPath, "txtOrderIntegrationOutputPath");
            this.txtOrderIntegrationOutputPath.Name = "txtOrderIntegrationOutputPath";
            // 
            // lblOutputPath
            // 
            resources.ApplyResources(this.lblOutputPath, "lblOutputPath");
            this.lblOutputPath.Name = "lblOutputPath";
            // 
            // GeneralControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxOrderIntegration);
            this.Controls.Add(this.pnlLanguageSelect);
            this.Controls.Add(this.pnlProjectTree);
            this.Controls.Add(this.pnlCheckUpdates);
            this.Controls.Add(this.pnlPerformActionInBackground);
            this.Controls.Add(this.pnlDefaultInvoiceReport);
            this.Controls.Add(this.panelMain);
            this.Name = "GeneralControl";
            this.pnlPerformActionInBackground.ResumeLayout(false);
            this.grpPerformActionInBackground.ResumeLayout(false);
            this.pnlSaveQuoteBackgroundOption.ResumeLayout(false);
            this.pnlOrderQuoteBackgroundOption.ResumeLayout(false);
            this.pnlDefaultInvoiceReport.ResumeLayout(false);
            this.pnlDefaultInvoiceReport.PerformLayout();
            this.panelMain.ResumeLayout(false);
            this.panelMain.PerformLayout();
            this.pnlCheckUpdates.ResumeLayout(false);
            this.pnlCheckUpdates.PerformLayout();
            this.pnlProjectTree.ResumeLayout(false);
            this.pnlProjectTree.PerformLayout();
            this.pnlLanguageSelect.ResumeLayout(false);
            this.gbxLanguageSelect.ResumeLayout(false);
            this.gbxLanguageSelect.PerformLayout();
            this.gbxOrderIntegration.ResumeLayout(false);
            this.gbxOrderIntegration.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlPerformActionInBackground;
        private System.Windows.Forms.GroupBox grpPerformActionInBackground;
        private System.Windows.Forms.Panel pnlSaveQuoteBackgroundOption;
        private System.Windows.Forms.Label lblSaveQuote;
        private System.Windows.Forms.ComboBox cboSaveQuoteBackgroundOption;
        private System.Windows.Forms.Panel pnlOrderQuoteBackgroundOption;
        private System.Windows.Forms.Label lblOrderQuote;
        private System.Windows.Forms.ComboBox cboOrderQuoteBackgroundOption;
        private System.Windows.Forms.Panel pnlDefaultInvoiceReport;
        private System.Windows.Forms.Label lblDefaultInvoiceReport;
        private System.Windows.Forms.ComboBox comboInvoiceReport;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.TextBox txtOpenQuoteLimit;
        private System.Windows.Forms.Label lblQuoteLimit;
        private System.Windows.Forms.ComboBox cbImagePPI;
        private System.Windows.Forms.Label lblImagePPI;
        private System.Windows.Forms.ComboBox comboDPRating;
        private System.Windows.Forms.Label lblCalculateDPRatings;
        private System.Windows.Forms.TextBox textBoxResHeight;
        private System.Windows.Forms.Label lblImageResolutionHeight;
        private System.Windows.Forms.TextBox textBoxResWidth;
        private System.Windows.Forms.Label lblImageResolutionWidth;
        private System.Windows.Forms.ComboBox comboMeasurmentDisplay;
        private System.Windows.Forms.Label lblMeasurementDisplay;
        private System.Windows.Forms.Panel pnlCheckUpdates;
        private System.Windows.Forms.CheckBox chkCheckForUpdates;
        private System.Windows.Forms.Panel pnlProjectTree;
        private System.Windows.Forms.Label lblProjectTreeLimit;
        private System.Windows.Forms.TextBox txtProjectTreeFilterOverride;
        private System.Windows.Forms.Label lblOrderProjectTree;
        private System.Windows.Forms.ComboBox cboOrderProjectTree;
        private System.Windows.Forms.Panel pnlLanguageSelect;
        private System.Windows.Forms.GroupBox gbxLanguageSelect;
        private System.Windows.Forms.Button btnManageLanguages;
        private System.Windows.Forms.ComboBox cboLanguage;
        private System.Windows.Forms.Label lblLanguageSelectWarning;
        private System.Windows.Forms.GroupBox gbxOrderIntegration;
        private System.Windows.Forms.CheckBox chkAutoRunIntegrationOnOrder;
        private System.Windows.Forms.TextBox txtOrderIntegrationOutputPath;
        private System.Windows.Forms.Label lblOutputPath;
        private System.Windows.Forms.Button btnOrderIntegrationPath;
    }
}
