namespace ZALDETIA.GeneralUI
{
    partial class FormAttributeDisplay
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAttributeDisplay));
            TenTec.Windows.iGridLib.iGColPattern iGridSettingsCol0Pattern = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGridSettingsCol1Pattern = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGridSettingsCol2Pattern = new TenTec.Windows.iGridLib.iGColPattern();
            this.iGridSettingsCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridSettingsCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridSettingsCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.panel3 = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.iGridAttributes = new TenTec.Windows.iGridLib.iGrid();
            this.iGridSettings = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.pnlDisclaimer = new System.Windows.Forms.Panel();
            this.lblDisclaimer = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pnlEdit = new System.Windows.Forms.Panel();
            this.btnEdit = new System.Windows.Forms.Button();
            this.pnlAcceptButton = new System.Windows.Forms.Panel();
            this.btnContinue = new System.Windows.Forms.Button();
            this.pnlExportButton = new System.Windows.Forms.Panel();
            this.btnExport = new System.Windows.Forms.Button();
            this.pnlCloseButton = new System.Windows.Forms.Panel();
            this.buttonClose = new System.Windows.Forms.Button();
            this.lblPreferenceMismatch = new System.Windows.Forms.Label();
            this.picPreferenceMismatch = new System.Windows.Forms.PictureBox();
            this.lblPreferenceMatches = new System.Windows.Forms.Label();
            this.picPreferenceMatches = new System.Windows.Forms.PictureBox();
            this.lblMessage = new System.Windows.Forms.Label();
            this.chkShowInconsistencies = new System.Windows.Forms.CheckBox();
            this.chkShowSettings = new System.Windows.Forms.CheckBox();
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGColHdrStyleDesign1 = new TenTec.Windows.iGridLib.iGColHdrStyleDesign();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.ttpIGridEditLineItem = new System.Windows.Forms.ToolTip(this.components);
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridAttributes)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.iGridSettings)).BeginInit();
            this.pnlDisclaimer.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlEdit.SuspendLayout();
            this.pnlAcceptButton.SuspendLayout();
            this.pnlExportButton.SuspendLayout();
            this.pnlCloseButton.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picPreferenceMismatch)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picPreferenceMatches)).BeginInit();
            this.SuspendLayout();
            // 
            // iGridSettingsCol0CellStyle
            // 
            this.iGridSettingsCol0CellStyle.ValueType = typeof(string);
            // 
            // iGridSettingsCol1CellStyle
            // 
            this.iGridSettingsCol1CellStyle.SingleClickEdit = TenTec.Windows.iGridLib.iGBool.False;
            this.iGridSettingsCol1CellStyle.Type = TenTec.Windows.iGridLib.iGCellType.CheckBox;
            this.iGridSettingsCol1CellStyle.ValueType = typeof(bool);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.splitContainer1);
            this.panel3.Controls.Add(this.pnlDisclaimer);
            this.panel3.Controls.Add(this.panel2);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.iGridAttributes);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.iGridSettings);
            // 
            // iGridAttributes
            // 
            this.iGridAttributes.BackColorEvenRows = System.Drawing.Color.White;
            this.iGridAttributes.BackColorOddRows = System.Drawing.Color.FromArgb(((int)(((byte)(236)))), ((int)(((byte)(255)))), ((int)(((byte)(234)))));
            resources.ApplyResources(this.iGridAttributes, "iGridAttributes");
            this.iGridAttributes.FrozenArea.ColCount = 1;
            this.iGridAttributes.Name = "iGridAttributes";
            this.iGridAttributes.RowResizeMode = TenTec.Windows.iGridLib.iGRowResizeMode.ColumnHeaderAndRows;
            this.iGridAttributes.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.CurCellRow;
            this.iGridAttributes.RowTextStartColNear = 1;
            this.iGridAttributes.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.iGridAttributes.AfterCommitEdit += new TenTec.Windows.iGridLib.iGAfterCommitEditEventHandler(this.iGridAttributes_AfterCommitEdit);
            this.iGridAttributes.CellMouseEnter += new TenTec.Windows.iGridLib.iGCellMouseEnterLeaveEventHandler(this.iGridAttributes_CellMouseEnter);
            this.iGridAttributes.CellDoubleClick += new TenTec.Windows.iGridLib.iGCellDoubleClickEventHandler(this.iGridAttributes_CellDoubleClick);
            this.iGridAttributes.CellClick += new TenTec.Windows.iGridLib.iGCellClickEventHandler(this.iGridAttributes_CellClick);
            this.iGridAttributes.ColOrderChanged += new TenTec.Windows.iGridLib.iGColOrderChangedEventHandler(this.iGridAttributes_ColOrderChanged);
            // 
            // iGridSettings
            // 
            iGridSettingsCol0Pattern.CellStyle = this.iGridSettingsCol0CellStyle;
            iGridSettingsCol0Pattern.ColHdrStyle = this.iGridSettingsCol0ColHdrStyle;
            iGridSettingsCol0Pattern.Key = "Name";
            resources.ApplyResources(iGridSettingsCol0Pattern, "iGColPattern1");
            iGridSettingsCol1Pattern.CellStyle = this.iGridSettingsCol1CellStyle;
            iGridSettingsCol1Pattern.ColHdrStyle = this.iGridSettingsCol0ColHdrStyle;
            iGridSettingsCol1Pattern.Key = "Include";
            resources.ApplyResources(iGridSettingsCol1Pattern, "iGColPattern2");
            iGridSettingsCol2Pattern.CellStyle = this.iGridSettingsCol1CellStyle;
            iGridSettingsCol2Pattern.ColHdrStyle = this.iGridSettingsCol0ColHdrStyle;
            iGridSettingsCol2Pattern.Key = "ConsistencyCheck";
            resources.ApplyResources(iGridSettingsCol2Pattern, "iGColPattern3");
            this.iGridSettings.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGridSettingsCol0Pattern,
            iGridSettingsCol1Pattern,
            iGridSettingsCol2Pattern});
            this.iGridSettings.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridSettings.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridSettings, "iGridSettings");
            this.iGridSettings.Header.Height = ((int)(resources.GetObject("iGridSettings.Header.Height")));
            this.iGridSettings.Name = "iGridSettings";
            this.iGridSettings.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.CurCellRow;
            this.iGridSettings.AfterCommitEdit += new TenTec.Windows.iGridLib.iGAfterCommitEditEventHandler(this.iGridSettings_EditCell);
            // 
            // pnlDisclaimer
            // 
            resources.ApplyResources(this.pnlDisclaimer, "pnlDisclaimer");
            this.pnlDisclaimer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlDisclaimer.Controls.Add(this.lblDisclaimer);
            this.pnlDisclaimer.Name = "pnlDisclaimer";
            // 
            // lblDisclaimer
            // 
            resources.ApplyResources(this.lblDisclaimer, "lblDisclaimer");
            this.lblDisclaimer.Name = "lblDisclaimer";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.pnlEdit);
            this.panel2.Controls.Add(this.pnlAcceptButton);
            this.panel2.Controls.Add(this.pnlExportButton);
            this.panel2.Controls.Add(this.pnlCloseButton);
            this.panel2.Controls.Add(this.lblPreferenceMismatch);
            this.panel2.Controls.Add(this.picPreferenceMismatch);
            this.panel2.Controls.Add(this.lblPreferenceMatches);
            this.panel2.Controls.Add(this.picPreferenceMatches);
            this.panel2.Controls.Add(this.lblMessage);
            this.panel2.Controls.Add(this.chkShowInconsistencies);
            this.panel2.Controls.Add(this.chkShowSettings);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // pnlEdit
            // 
            this.pnlEdit.Controls.Add(this.btnEdit);
            resources.ApplyResources(this.pnlEdit, "pnlEdit");
            this.pnlEdit.Name = "pnlEdit";
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // pnlAcceptButton
            // 
            this.pnlAcceptButton.Controls.Add(this.btnContinue);
            resources.ApplyResources(this.pnlAcceptButton, "pnlAcceptButton");
            this.pnlAcceptButton.Name = "pnlAcceptButton";
            // 
            // btnContinue
            // 
            this.btnContinue.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnContinue, "btnContinue");
            this.btnContinue.Name = "btnContinue";
            this.btnContinue.UseVisualStyleBackColor = true;
            this.btnContinue.Click += new System.EventHandler(this.btnContinue_Click);
            // 
            // pnlExportButton
            // 
            this.pnlExportButton.Controls.Add(this.btnExport);
            resources.ApplyResources(this.pnlExportButton, "pnlExportButton");
            this.pnlExportButton.Name = "pnlExportButton";
            // 
            // btnExport
            // 
            resources.ApplyResources(this.btnExport, "btnExport");
            this.btnExport.Name = "btnExport";
            this.btnExport.UseVisualStyleBackColor = true;
            this.btnExport.Click += new System.EventHandler(this.btnExport_Click);
            // 
            // pnlCloseButton
            // 
            this.pnlCloseButton.Controls.Add(this.buttonClose);
            resources.ApplyResources(this.pnlCloseButton, "pnlCloseButton");
            this.pnlCloseButton.Name = "pnlCloseButton";
            // 
            // buttonClose
            // 
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.buttonClose, "buttonClose");
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // lblPreferenceMismatch
            // 
            resources.ApplyResources(this.lblPreferenceMismatch, "lblPreferenceMismatch");
            this.lblPreferenceMismatch.Name = "lblPreferenceMismatch";
            // 
            // picPreferenceMismatch
            // 
            resources.ApplyResources(this.picPreferenceMismatch, "picPreferenceMismatch");
            this.picPreferenceMismatch.Name = "picPreferenceMismatch";
            this.picPreferenceMismatch.TabStop = false;
            // 
            // lblPreferenceMatches
            // 
            resources.ApplyResources(this.lblPreferenceMatches, "lblPreferenceMatches");
            this.lblPreferenceMatches.Name = "lblPreferenceMatches";
            // 
            // picPreferenceMatches
            // 
            resources.ApplyResources(this.picPreferenceMatches, "picPreferenceMatches");
            this.picPreferenceMatches.Name = "picPreferenceMatches";
            this.picPreferenceMatches.TabStop = false;
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.BackColor = System.Drawing.SystemColors.Control;
            this.lblMessage.ForeColor = System.Drawing.Color.Red;
            this.lblMessage.Name = "lblMessage";
            // 
            // chkShowInconsistencies
            // 
            resources.ApplyResources(this.chkShowInconsistencies, "chkShowInconsistencies");
            this.chkShowInconsistencies.Name = "chkShowInconsistencies";
            this.chkShowInconsistencies.UseVisualStyleBackColor = true;
            this.chkShowInconsistencies.CheckedChanged += new System.EventHandler(this.chkShowInconsistencies_CheckChanged);
            // 
            // chkShowSettings
            // 
            resources.ApplyResources(this.chkShowSettings, "chkShowSettings");
            this.chkShowSettings.Name = "chkShowSettings";
            this.chkShowSettings.UseVisualStyleBackColor = true;
            this.chkShowSettings.CheckedChanged += new System.EventHandler(this.chkShowSettings_CheckedChanged);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "XPMatchesPreference.png");
            this.imageList1.Images.SetKeyName(1, "XPDoesNotMatchPreference.png");
            // 
            // FormAttributeDisplay
            // 
            this.AcceptButton = this.btnContinue;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonClose;
            this.Controls.Add(this.panel3);
            this.Name = "FormAttributeDisplay";
            this.Load += new System.EventHandler(this.FormAttributeDisplay_Load);
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridAttributes)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.iGridSettings)).EndInit();
            this.pnlDisclaimer.ResumeLayout(false);
            this.pnlDisclaimer.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.pnlEdit.ResumeLayout(false);
            this.pnlAcceptButton.ResumeLayout(false);
            this.pnlExportButton.ResumeLayout(false);
            this.pnlCloseButton.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picPreferenceMismatch)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picPreferenceMatches)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button buttonClose;
        private System.Windows.Forms.Button btnExport;
        private System.Windows.Forms.CheckBox chkShowSettings;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private TenTec.Windows.iGridLib.iGrid iGridAttributes;
        private System.Windows.Forms.CheckBox chkShowInconsistencies;
        private TenTec.Windows.iGridLib.iGrid iGridSettings;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridSettingsCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridSettingsCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridSettingsCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyleDesign iGColHdrStyleDesign1;
        private System.Windows.Forms.Button btnContinue;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Label lblPreferenceMismatch;
        private System.Windows.Forms.PictureBox picPreferenceMismatch;
        private System.Windows.Forms.Label lblPreferenceMatches;
        private System.Windows.Forms.PictureBox picPreferenceMatches;

        private System.Windows.Forms.Panel pnlAcceptButton;
        private System.Windows.Forms.Panel pnlExportButton;
        private System.Windows.Forms.Panel pnlCloseButton;
        private System.Windows.Forms.Panel pnlDisclaimer;
        private System.Windows.Forms.Label lblDisclaimer;
        private System.Windows.Forms.Panel pnlEdit;
        private System.Windows.Forms.Button btnEdit;
        private System.Windows.Forms.ToolTip ttpIGridEditLineItem;
    }
}
