namespace WeltaRia
{
    partial class FormMsgOfTheDayAddOrEdit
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMsgOfTheDayAddOrEdit));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnLoadFile = new System.Windows.Forms.Button();
            this.openMessageFile = new System.Windows.Forms.OpenFileDialog();
            this.gbAddEditMOTD = new System.Windows.Forms.GroupBox();
            this.chkAcknowledegable = new System.Windows.Forms.CheckBox();
            this.cboFormat = new System.Windows.Forms.ComboBox();
            this.lblFormat = new System.Windows.Forms.Label();
            this.rtxtContents = new System.Windows.Forms.RichTextBox();
            this.cboPriority = new System.Windows.Forms.ComboBox();
            this.lblPriority = new System.Windows.Forms.Label();
            this.lblMessage = new System.Windows.Forms.Label();
            this.txtTitle = new System.Windows.Forms.TextBox();
            this.lblTitle = new System.Windows.Forms.Label();
            this.txtLastUpdated = new System.Windows.Forms.TextBox();
            this.lblLastUpdated = new System.Windows.Forms.Label();
            this.txtDateCreated = new System.Windows.Forms.TextBox();
            this.lblCreationDate = new System.Windows.Forms.Label();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pnlMOTD = new System.Windows.Forms.Panel();
            this.pnlBrandAssociations = new System.Windows.Forms.Panel();
            this.ctrlApplicationAssociations = new ZALDETIA.GeneralUI.ApplicationAssociations();
            this.ctrlBrandAssociations = new ZALDETIA.GeneralUI.BrandAssociations();
            this.gbAddEditMOTD.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlMOTD.SuspendLayout();
            this.pnlBrandAssociations.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnLoadFile
            // 
            resources.ApplyResources(this.btnLoadFile, "btnLoadFile");
            this.btnLoadFile.Name = "btnLoadFile";
            this.btnLoadFile.UseVisualStyleBackColor = true;
            this.btnLoadFile.Click += new System.EventHandler(this.btnLoadFile_Click);
            // 
            // openMessageFile
            // 
            resources.ApplyResources(this.openMessageFile, "openMessageFile");
            // 
            // gbAddEditMOTD
            // 
            resources.ApplyResources(this.gbAddEditMOTD, "gbAddEditMOTD");
            this.gbAddEditMOTD.Controls.Add(this.chkAcknowledegable);
            this.gbAddEditMOTD.Controls.Add(this.cboFormat);
            this.gbAddEditMOTD.Controls.Add(this.lblFormat);
            this.gbAddEditMOTD.Controls.Add(this.btnLoadFile);
            this.gbAddEditMOTD.Controls.Add(this.rtxtContents);
            this.gbAddEditMOTD.Controls.Add(this.cboPriority);
            this.gbAddEditMOTD.Controls.Add(this.lblPriority);
            this.gbAddEditMOTD.Controls.Add(this.lblMessage);
            this.gbAddEditMOTD.Controls.Add(this.txtTitle);
            this.gbAddEditMOTD.Controls.Add(this.lblTitle);
            this.gbAddEditMOTD.Controls.Add(this.txtLastUpdated);
            this.gbAddEditMOTD.Controls.Add(this.lblLastUpdated);
            this.gbAddEditMOTD.Controls.Add(this.txtDateCreated);
            this.gbAddEditMOTD.Controls.Add(this.lblCreationDate);
            this.gbAddEditMOTD.Name = "gbAddEditMOTD";
            this.gbAddEditMOTD.TabStop = false;
            // 
            // chkAcknowledegable
            // 
            resources.ApplyResources(this.chkAcknowledegable, "chkAcknowledegable");
            this.chkAcknowledegable.Name = "chkAcknowledegable";
            this.chkAcknowledegable.UseVisualStyleBackColor = true;
            // 
            // cboFormat
            // 
            resources.ApplyResources(this.cboFormat, "cboFormat");
            this.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboFormat.Name = "cboFormat";
            // 
            // lblFormat
            // 
            resources.ApplyResources(this.lblFormat, "lblFormat");
            this.lblFormat.Name = "lblFormat";
            // 
            // rtxtContents
            // 
            resources.ApplyResources(this.rtxtContents, "rtxtContents");
            this.rtxtContents.Name = "rtxtContents";
            // 
            // cboPriority
            // 
            this.cboPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPriority.Items.AddRange(new object[] {
            resources.GetString("cboPriority.Items"),
            resources.GetString("cboPriority.Items1"),
            resources.GetString("cboPriority.Items2"),
            resources.GetString("cboPriority.Items3"),
            resources.GetString("cboPriority.Items4"),
            resources.GetString("cboPriority.Items5")});
            resources.ApplyResources(this.cboPriority, "cboPriority");
            this.cboPriority.Name = "cboPriority";
            // 
            // lblPriority
            // 
            resources.ApplyResources(this.lblPriority, "lblPriority");
            this.lblPriority.Name = "lblPriority";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // txtTitle
            // 
            resources.ApplyResources(this.txtTitle, "txtTitle");
            this.txtTitle.Name = "txtTitle";
            // 
            // lblTitle
            // 
            resources.ApplyResources(this.lblTitle, "lblTitle");
            this.lblTitle.Name = "lblTitle";
            // 
            // txtLastUpdated
            // 
            resources.ApplyResources(this.txtLastUpdated, "txtLastUpdated");
            this.txtLastUpdated.Name = "txtLastUpdated";
            // 
            // lblLastUpdated
            // 
            resources.ApplyResources(this.lblLastUpdated, "lblLastUpdated");
            this.lblLastUpdated.Name = "lblLastUpdated";
            // 
            // txtDateCreated
            // 
            resources.ApplyResources(this.txtDateCreated, "txtDateCreated");
            this.txtDateCreated.Name = "txtDateCreated";
            // 
            // lblCreationDate
            // 
            resources.ApplyResources(this.lblCreationDate, "lblCreationDate");
            this.lblCreationDate.Name = "lblCreationDate";
            // 
            // pnlBottom
            // 
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnOK);
            this.pnlBottom.Name = "pnlBottom";
            // 
            // pnlMOTD
            // 
            this.pnlMOTD.Controls.Add(this.gbAddEditMOTD);
            resources.ApplyResources(this.pnlMOTD, "pnlMOTD");
            this.pnlMOTD.Name = "pnlMOTD";
            // 
            // pnlBrandAssociations
            // 
            this.pnlBrandAssociations.Controls.Add(this.ctrlApplicationAssociations);
            this.pnlBrandAssociations.Controls.Add(this.ctrlBrandAssociations);
            resources.ApplyResources(this.pnlBrandAssociations, "pnlBrandAssociations");
            this.pnlBrandAssociations.Name = "pnlBrandAssociations";
            // 
            // ctrlApplicationAssociations
            // 
            resources.ApplyResources(this.ctrlApplicationAssociations, "ctrlApplicationAssociations");
            this.ctrlApplicationAssociations.Name = "ctrlApplicationAssociations";
            // 
            // ctrlBrandAssociations
            // 
            resources.ApplyResources(this.ctrlBrandAssociations, "ctrlBrandAssociations");
            this.ctrlBrandAssociations.Name = "ctrlBrandAssociations";
            // 
            // FormMsgOfTheDayAddOrEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlMOTD);
            this.Controls.Add(this.pnlBrandAssociations);
            this.Controls.Add(this.pnlBottom);
            this.Name = "FormMsgOfTheDayAddOrEdit";
            this.ShowInTaskbar = false;
            this.gbAddEditMOTD.ResumeLayout(false);
            this.gbAddEditMOTD.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.pnlMOTD.ResumeLayout(false);
            this.pnlBrandAssociations.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.Button btnLoadFile;
        private System.Windows.Forms.OpenFileDialog openMessageFile;
        private System.Windows.Forms.GroupBox gbAddEditMOTD;
        private System.Windows.Forms.ComboBox cboFormat;
        private System.Windows.Forms.Label lblFormat;
        private System.Windows.Forms.RichTextBox rtxtContents;
        private System.Windows.Forms.ComboBox cboPriority;
        private System.Windows.Forms.Label lblPriority;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.TextBox txtTitle;
        private System.Windows.Forms.Label lblTitle;
        private System.Windows.Forms.TextBox txtLastUpdated;
        private System.Windows.Forms.Label lblLastUpdated;
        private System.Windows.Forms.TextBox txtDateCreated;
        private System.Windows.Forms.Label lblCreationDate;
        private System.Windows.Forms.CheckBox chkAcknowledegable;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlMOTD;
        private System.Windows.Forms.Panel pnlBrandAssociations;
        private ZALDETIA.GeneralUI.BrandAssociations ctrlBrandAssociations;
        private ZALDETIA.GeneralUI.ApplicationAssociations ctrlApplicationAssociations;

    }
}
