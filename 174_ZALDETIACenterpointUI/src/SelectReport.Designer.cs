namespace ZALDETIA.CenterpointUI
{
    partial class SelectReport
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SelectReport));
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.listReports = new System.Windows.Forms.ListBox();
            this.textDesc = new System.Windows.Forms.RichTextBox();
            this.butPrint = new System.Windows.Forms.Button();
            this.butFax = new System.Windows.Forms.Button();
            this.tcBoth = new System.Windows.Forms.TabControl();
            this.tpSingle = new System.Windows.Forms.TabPage();
            this.pnlSingle = new System.Windows.Forms.Panel();
            this.tpMulti = new System.Windows.Forms.TabPage();
            this.pnlMulti = new System.Windows.Forms.Panel();
            this.txtDescMulti = new System.Windows.Forms.RichTextBox();
            this.listReportsMulti = new System.Windows.Forms.ListBox();
            this.pnlBase = new System.Windows.Forms.Panel();
            this.pnlLanguageSelect = new System.Windows.Forms.Panel();
            this.lblLanguage = new System.Windows.Forms.Label();
            this.cboLanguage = new System.Windows.Forms.ComboBox();
            this.butSign = new System.Windows.Forms.Button();
            this.gpQuoteHeader = new System.Windows.Forms.GroupBox();
            this.btnManageQuoteHeader = new System.Windows.Forms.Button();
            this.cbQuoteHeaders = new System.Windows.Forms.ComboBox();
            this.pnlButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.tcBoth.SuspendLayout();
            this.tpSingle.SuspendLayout();
            this.pnlSingle.SuspendLayout();
            this.tpMulti.SuspendLayout();
            this.pnlMulti.SuspendLayout();
            this.pnlLanguageSelect.SuspendLayout();
            this.gpQuoteHeader.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // BtnCancel
            // 
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.BtnCancel.Name = "BtnCancel";
            // 
            // BtnOK
            // 
            resources.ApplyResources(this.BtnOK, "BtnOK");
            this.BtnOK.Name = "BtnOK";
            this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
            // 
            // listReports
            // 
            resources.ApplyResources(this.listReports, "listReports");
            this.listReports.Name = "listReports";
            this.listReports.SelectedIndexChanged += new System.EventHandler(this.listReports_SelectedIndexChanged);
            this.listReports.DoubleClick += new System.EventHandler(this.listReports_DoubleClick);
            // 
            // textDesc
            // 
            resources.ApplyResources(this.textDesc, "textDesc");
            this.textDesc.Name = "textDesc";
            this.textDesc.ReadOnly = true;
            // 
            // butPrint
            // 
            resources.ApplyResources(this.butPrint, "butPrint");
            this.butPrint.Name = "butPrint";
            this.butPrint.Click += new System.EventHandler(this.butPrint_Click);
            // 
            // butFax
            // 
            resources.ApplyResources(this.butFax, "butFax");
            this.butFax.Name = "butFax";
            this.butFax.Click += new System.EventHandler(this.butFax_Click);
            // 
            // tcBoth
            // 
            resources.ApplyResources(this.tcBoth, "tcBoth");
            this.tcBoth.Controls.Add(this.tpSingle);
            this.tcBoth.Controls.Add(this.tpMulti);
            this.tcBoth.Name = "tcBoth";
            this.tcBoth.SelectedIndex = 0;
            this.tcBoth.TabStop = false;
            this.tcBoth.SelectedIndexChanged += new System.EventHandler(this.tcBoth_SelectedIndexChanged);
            // 
            // tpSingle
            // 
            this.tpSingle.Controls.Add(this.pnlSingle);
            resources.ApplyResources(this.tpSingle, "tpSingle");
            this.tpSingle.Name = "tpSingle";
            this.tpSingle.UseVisualStyleBackColor = true;
            // 
            // pnlSingle
            // 
            resources.ApplyResources(this.pnlSingle, "pnlSingle");
            this.pnlSingle.Controls.Add(this.textDesc);
            this.pnlSingle.Controls.Add(this.listReports);
            this.pnlSingle.Name = "pnlSingle";
            // 
            // tpMulti
            // 
            this.tpMulti.Controls.Add(this.pnlMulti);
            resources.ApplyResources(this.tpMulti, "tpMulti");
            this.tpMulti.Name = "tpMulti";
            this.tpMulti.UseVisualStyleBackColor = true;
            // 
            // pnlMulti
            // 
            resources.ApplyResources(this.pnlMulti, "pnlMulti");
            this.pnlMulti.Controls.Add(this.txtDescMulti);
            this.pnlMulti.Controls.Add(this.listReportsMulti);
            this.pnlMulti.Name = "pnlMulti";
            // 
            // txtDescMulti
            // 
            resources.ApplyResources(this.txtDescMulti, "txtDescMulti");
            this.txtDescMulti.Name = "txtDescMulti";
            this.txtDescMulti.ReadOnly = true;
            // 
            // listReportsMulti
            // 
            resources.ApplyResources(this.listReportsMulti, "listReportsMulti");
            this.listReportsMulti.Name = "listReportsMulti";
            this.listReportsMulti.SelectedIndexChanged += new System.EventHandler(this.listReportsMulti_SelectedIndexChanged);
            this.listReportsMulti.DoubleClick += new System.EventHandler(this.BtnOK_Click);
            // 
            // pnlBase
            // 
            resources.ApplyResources(this.pnlBase, "pnlBase");
            this.pnlBase.Name = "pnlBase";
            // 
            // pnlLanguageSelect
            // 
            this.pnlLanguageSelect.Controls.Add(this.lblLanguage);
            this.pnlLanguageSelect.Controls.Add(this.cboLanguage);
            resources.ApplyResources(this.pnlLanguageSelect, "pnlLanguageSelect");
            this.pnlLanguageSelect.Name = "pnlLanguageSelect";
            // 
            // lblLanguage
            // 
            resources.ApplyResources(this.lblLanguage, "lblLanguage");
            this.lblLanguage.Name = "lblLanguage";
            // 
            // cboLanguage
            // 
            resources.ApplyResources(this.cboLanguage, "cboLanguage");
            this.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLanguage.FormattingEnabled = true;
            this.cboLanguage.Name = "cboLanguage";
            this.cboLanguage.Sorted = true;
            // 
            // butSign
            // 
            resources.ApplyResources(this.butSign, "butSign");
            this.butSign.Name = "butSign";
            this.butSign.Click += new System.EventHandler(this.butSign_Click);
            // 
            // gpQuoteHeader
            // 
            this.gpQuoteHeader.Controls.Add(this.btnManageQuoteHeader);
            this.gpQuoteHeader.Controls.Add(this.cbQuoteHeaders);
            resources.ApplyResources(this.gpQuoteHeader, "gpQuoteHeader");
            this.gpQuoteHeader.Name = "gpQuoteHeader";
            this.gpQuoteHeader.TabStop = false;
            // 
            // btnManageQuoteHeader
            // 
            resources.ApplyResources(this.btnManageQuoteHeader, "btnManageQuoteHeader");
            this.btnManageQuoteHeader.Name = "btnManageQuoteHeader";
            this.btnManageQuoteHeader.UseVisualStyleBackColor = true;
            this.btnManageQuoteHeader.Click += new System.EventHandler(this.btnManageQuoteHeader_Click);
            // 
            // cbQuoteHeaders
            // 
            this.cbQuoteHeaders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbQuoteHeaders.FormattingEnabled = true;
            resources.ApplyResources(this.cbQuoteHeaders, "cbQuoteHeaders");
            this.cbQuoteHeaders.Name = "cbQuoteHeaders";
            // 
            // pnlButtons
            // 
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Controls.Add(this.BtnCancel);
            this.pnlButtons.Controls.Add(this.butPrint);
            this.pnlButtons.Controls.Add(this.BtnOK);
            this.pnlButtons.Controls.Add(this.butFax);
            this.pnlButtons.Controls.Add(this.butSign);
            this.pnlButtons.Name = "pnlButtons";
            // 
            // SelectReport
            // 
            this.AcceptButton = this.BtnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.BtnCancel;
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.gpQuoteHeader);
            this.Controls.Add(this.pnlLanguageSelect);
            this.Controls.Add(this.tcBoth);
            this.Controls.Add(this.pnlBase);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.HelpButton = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SelectReport";
            this.ShowInTaskbar = false;
            this.Shown += new System.EventHandler(this.SelectReport_Shown);
            this.tcBoth.ResumeLayout(false);
            this.tpSingle.ResumeLayout(false);
            this.pnlSingle.ResumeLayout(false);
            this.tpMulti.ResumeLayout(false);
            this.pnlMulti.ResumeLayout(false);
            this.pnlLanguageSelect.ResumeLayout(false);
            this.pnlLanguageSelect.PerformLayout();
            this.gpQuoteHeader.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlButtons.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button BtnCancel;
        private System.Windows.Forms.Button BtnOK;
        private System.Windows.Forms.ListBox listReports;
        private System.Windows.Forms.RichTextBox textDesc;
        private System.Windows.Forms.Button butPrint;
        private System.Windows.Forms.Button butFax;
        private System.Windows.Forms.TabControl tcBoth;
        private System.Windows.Forms.TabPage tpSingle;
        private System.Windows.Forms.TabPage tpMulti;
        private System.Windows.Forms.Panel pnlBase;
        private System.Windows.Forms.Panel pnlSingle;
        private System.Windows.Forms.Panel pnlMulti;
        private System.Windows.Forms.RichTextBox txtDescMulti;
        private System.Windows.Forms.ListBox listReportsMulti;
        private System.Windows.Forms.Panel pnlLanguageSelect;
        private System.Windows.Forms.Label lblLanguage;
        private System.Windows.Forms.ComboBox cboLanguage;
        private System.Windows.Forms.GroupBox gpQuoteHeader;
        private System.Windows.Forms.ComboBox cbQuoteHeaders;
        private System.Windows.Forms.Button btnManageQuoteHeader;
        private System.Windows.Forms.Button butSign;
        private System.Windows.Forms.FlowLayoutPanel pnlButtons;
    }
}
