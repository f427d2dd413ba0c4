namespace ZALDETIA.UserManagement
{
    partial class FormAddEditPricingProfile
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditPricingProfile));
            this.pnlTop = new System.Windows.Forms.Panel();
            this.pnlClient = new System.Windows.Forms.Panel();
            this.cmbClients = new System.Windows.Forms.ComboBox();
            this.lblClient = new System.Windows.Forms.Label();
            this.pnlMarkup = new System.Windows.Forms.Panel();
            this.radioDiscount = new System.Windows.Forms.RadioButton();
            this.radioMarkup = new System.Windows.Forms.RadioButton();
            this.dtpEndDate = new System.Windows.Forms.DateTimePicker();
            this.lblEnd = new System.Windows.Forms.Label();
            this.dtpStartDate = new System.Windows.Forms.DateTimePicker();
            this.lblStart = new System.Windows.Forms.Label();
            this.txtProfileName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.pnlProfileDetail = new System.Windows.Forms.Panel();
            this.pricingProfileGroupsControl = new ZALDETIA.QuotePreferences.PricingProfileGroupsControl();
            this.pnlTop.SuspendLayout();
            this.pnlClient.SuspendLayout();
            this.pnlMarkup.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlProfileDetail.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.pnlClient);
            this.pnlTop.Controls.Add(this.pnlMarkup);
            this.pnlTop.Controls.Add(this.dtpEndDate);
            this.pnlTop.Controls.Add(this.lblEnd);
            this.pnlTop.Controls.Add(this.dtpStartDate);
            this.pnlTop.Controls.Add(this.lblStart);
            this.pnlTop.Controls.Add(this.txtProfileName);
            this.pnlTop.Controls.Add(this.lblName);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // pnlClient
            // 
            this.pnlClient.Controls.Add(this.cmbClients);
            this.pnlClient.Controls.Add(this.lblClient);
            resources.ApplyResources(this.pnlClient, "pnlClient");
            this.pnlClient.Name = "pnlClient";
            // 
            // cmbClients
            // 
            this.cmbClients.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbClients.FormattingEnabled = true;
            resources.ApplyResources(this.cmbClients, "cmbClients");
            this.cmbClients.Name = "cmbClients";
            // 
            // lblClient
            // 
            resources.ApplyResources(this.lblClient, "lblClient");
            this.lblClient.Name = "lblClient";
            // 
            // pnlMarkup
            // 
            this.pnlMarkup.Controls.Add(this.radioDiscount);
            this.pnlMarkup.Controls.Add(this.radioMarkup);
            resources.ApplyResources(this.pnlMarkup, "pnlMarkup");
            this.pnlMarkup.Name = "pnlMarkup";
            // 
            // radioDiscount
            // 
            resources.ApplyResources(this.radioDiscount, "radioDiscount");
            this.radioDiscount.Checked = true;
            this.radioDiscount.Name = "radioDiscount";
            this.radioDiscount.TabStop = true;
            this.radioDiscount.UseVisualStyleBackColor = true;
            this.radioDiscount.CheckedChanged += new System.EventHandler(this.radioDiscount_CheckedChanged);
            // 
            // radioMarkup
            // 
            resources.ApplyResources(this.radioMarkup, "radioMarkup");
            this.radioMarkup.Name = "radioMarkup";
            this.radioMarkup.UseVisualStyleBackColor = true;
            this.radioMarkup.CheckedChanged += new System.EventHandler(this.radioMarkup_CheckedChanged);
            // 
            // dtpEndDate
            // 
            resources.ApplyResources(this.dtpEndDate, "dtpEndDate");
            this.dtpEndDate.Checked = false;
            this.dtpEndDate.Name = "dtpEndDate";
            this.dtpEndDate.ShowCheckBox = true;
            // 
            // lblEnd
            // 
            resources.ApplyResources(this.lblEnd, "lblEnd");
            this.lblEnd.Name = "lblEnd";
            // 
            // dtpStartDate
            // 
            resources.ApplyResources(this.dtpStartDate, "dtpStartDate");
            this.dtpStartDate.Checked = false;
            this.dtpStartDate.Name = "dtpStartDate";
            this.dtpStartDate.ShowCheckBox = true;
            // 
            // lblStart
            // 
            resources.ApplyResources(this.lblStart, "lblStart");
            this.lblStart.Name = "lblStart";
            // 
            // txtProfileName
            // 
            resources.ApplyResources(this.txtProfileName, "txtProfileName");
            this.txtProfileName.Name = "txtProfileName";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnCancel);
            this.pnlBottom.Controls.Add(this.btnSave);
            this.pnlBottom.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // pnlProfileDetail
            // 
            this.pnlProfileDetail.Controls.Add(this.pricingProfileGroupsControl);
            resources.ApplyResources(this.pnlProfileDetail, "pnlProfileDetail");
            this.pnlProfileDetail.Name = "pnlProfileDetail";
            // 
            // pricingProfileGroupsControl
            // 
            resources.ApplyResources(this.pricingProfileGroupsControl, "pricingProfileGroupsControl");
            this.pricingProfileGroupsControl.Name = "pricingProfileGroupsControl";
            // 
            // FormAddEditPricingProfile
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlProfileDetail);
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlTop);
            this.MinimizeBox = false;
            this.Name = "FormAddEditPricingProfile";
            this.ShowInTaskbar = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormAddEditPricingProfile_FormClosing);
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.pnlClient.ResumeLayout(false);
            this.pnlClient.PerformLayout();
            this.pnlMarkup.ResumeLayout(false);
            this.pnlMarkup.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.pnlProfileDetail.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Label lblStart;
        private System.Windows.Forms.RadioButton radioDiscount;
        private System.Windows.Forms.RadioButton radioMarkup;
        private System.Windows.Forms.TextBox txtProfileName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.DateTimePicker dtpStartDate;
        private System.Windows.Forms.Label lblEnd;
        private System.Windows.Forms.DateTimePicker dtpEndDate;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Panel pnlProfileDetail;
        private QuotePreferences.PricingProfileGroupsControl pricingProfileGroupsControl;
        private System.Windows.Forms.Panel pnlMarkup;
        private System.Windows.Forms.Panel pnlClient;
        private System.Windows.Forms.ComboBox cmbClients;
        private System.Windows.Forms.Label lblClient;
    }
}
