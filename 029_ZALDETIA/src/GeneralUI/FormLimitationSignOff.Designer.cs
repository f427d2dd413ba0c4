namespace ZALDETIA.GeneralUI
{
    partial class FormLimitationSignOff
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLimitationSignOff));
            TenTec.Windows.iGridLib.iGColPattern iGColPattern5 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern6 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern7 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern8 = new TenTec.Windows.iGridLib.iGColPattern();
            this.CheckColStyle = new TenTec.Windows.iGridLib.iGCellStyleDesign();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridLimitations = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.pnlLimitations = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnBack = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.pnlDisclaimer = new System.Windows.Forms.Panel();
            this.lblDisclaimer = new System.Windows.Forms.Label();
            this.iGCellStyleDesign1 = new TenTec.Windows.iGridLib.iGCellStyleDesign();
            this.AcceptColStyle = new TenTec.Windows.iGridLib.iGCellStyleDesign();
            ((System.ComponentModel.ISupportInitialize)(this.iGridLimitations)).BeginInit();
            this.pnlLimitations.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlDisclaimer.SuspendLayout();
            this.SuspendLayout();
            // 
            // CheckColStyle
            // 
            resources.ApplyResources(this.CheckColStyle, "CheckColStyle");
            ((TenTec.Windows.iGridLib.iGCellStyle)(this.CheckColStyle)).SingleClickEdit = TenTec.Windows.iGridLib.iGBool.False;
            ((TenTec.Windows.iGridLib.iGCellStyle)(this.CheckColStyle)).Type = TenTec.Windows.iGridLib.iGCellType.Check;
            // 
            // iGColPattern5
            // 
            iGColPattern5.CellStyle = this.iGrid1DefaultCellStyle;
            iGColPattern5.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            iGColPattern5.Key = "ln";
            resources.ApplyResources(iGColPattern5, "iGColPattern5");
            // 
            // iGColPattern6
            // 
            iGColPattern6.CellStyle = this.iGrid1DefaultCellStyle;
            iGColPattern6.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            iGColPattern6.Key = "rm";
            resources.ApplyResources(iGColPattern6, "iGColPattern6");
            // 
            // iGColPattern7
            // 
            iGColPattern7.CellStyle = this.iGrid1DefaultCellStyle;
            iGColPattern7.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            iGColPattern7.Key = "li";
            resources.ApplyResources(iGColPattern7, "iGColPattern7");
            // 
            // iGColPattern8
            // 
            iGColPattern8.CellStyle = ((TenTec.Windows.iGridLib.iGCellStyle)(this.CheckColStyle));
            iGColPattern8.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            iGColPattern8.Key = "ac";
            resources.ApplyResources(iGColPattern8, "iGColPattern8");
            // 
            // iGridLimitations
            // 
            this.iGridLimitations.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern5,
            iGColPattern6,
            iGColPattern7,
            iGColPattern8});
            this.iGridLimitations.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridLimitations.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridLimitations, "iGridLimitations");
            this.iGridLimitations.Header.Height = (int)resources.GetObject("iGridLimitations.Header.Height");
            this.iGridLimitations.Name = "iGridLimitations";
            this.iGridLimitations.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.None;
            this.iGridLimitations.AfterCommitEdit += new TenTec.Windows.iGridLib.iGAfterCommitEditEventHandler(this.iGridLimitations_AfterCommitEdit);
            // 
            // pnlLimitations
            // 
            this.pnlLimitations.Controls.Add(this.iGridLimitations);
            resources.ApplyResources(this.pnlLimitations, "pnlLimitations");
            this.pnlLimitations.Name = "pnlLimitations";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Controls.Add(this.btnBack);
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnSelectAll);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnBack
            // 
            resources.ApplyResources(this.btnBack, "btnBack");
            this.btnBack.DialogResult = System.Windows.Forms.DialogResult.Abort;
            this.btnBack.Name = "btnBack";
            this.btnBack.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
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
            // FormLimitationSignOff
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlLimitations);
            this.Controls.Add(this.pnlDisclaimer);
            this.Controls.Add(this.pnlButtons);
            this.Name = "FormLimitationSignOff";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.iGridLimitations)).EndInit();
            this.pnlLimitations.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.pnlDisclaimer.ResumeLayout(false);
            this.pnlDisclaimer.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private TenTec.Windows.iGridLib.iGrid iGridLimitations;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private System.Windows.Forms.Panel pnlLimitations;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlDisclaimer;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnBack;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.Label lblDisclaimer;
        private TenTec.Windows.iGridLib.iGCellStyleDesign AcceptColStyle;
        private TenTec.Windows.iGridLib.iGCellStyleDesign iGCellStyleDesign1;
        private TenTec.Windows.iGridLib.iGCellStyleDesign CheckColStyle;
    }
}
