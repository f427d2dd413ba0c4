namespace ZALDETIA.CenterpointUI
{
    partial class FormProjectGridDisplaySettings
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProjectGridDisplaySettings));
            this.groupBoxDisplayColumns = new System.Windows.Forms.GroupBox();
            this.checkBoxClientNumber = new System.Windows.Forms.CheckBox();
            this.checkBoxClientName = new System.Windows.Forms.CheckBox();
            this.checkBoxLastModified = new System.Windows.Forms.CheckBox();
            this.checkBoxQuoteStatus = new System.Windows.Forms.CheckBox();
            this.checkBoxPONumber = new System.Windows.Forms.CheckBox();
            this.checkBoxCreationDate = new System.Windows.Forms.CheckBox();
            this.checkBoxQuoteNumber = new System.Windows.Forms.CheckBox();
            this.checkBoxContactName = new System.Windows.Forms.CheckBox();
            this.checkBoxProjectName = new System.Windows.Forms.CheckBox();
            this.checkBoxQuoteName = new System.Windows.Forms.CheckBox();
            this.groupBoxView = new System.Windows.Forms.GroupBox();
            this.comboBoxViews = new System.Windows.Forms.ComboBox();
            this.labelView = new System.Windows.Forms.Label();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.buttonRestoreDefaults = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.groupBoxDisplayColumns.SuspendLayout();
            this.groupBoxView.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxDisplayColumns
            // 
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxClientNumber);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxClientName);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxLastModified);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxQuoteStatus);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxPONumber);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxCreationDate);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxQuoteNumber);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxContactName);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxProjectName);
            this.groupBoxDisplayColumns.Controls.Add(this.checkBoxQuoteName);
            resources.ApplyResources(this.groupBoxDisplayColumns, "groupBoxDisplayColumns");
            this.groupBoxDisplayColumns.Name = "groupBoxDisplayColumns";
            this.groupBoxDisplayColumns.TabStop = false;
            // 
            // checkBoxClientNumber
            // 
            resources.ApplyResources(this.checkBoxClientNumber, "checkBoxClientNumber");
            this.checkBoxClientNumber.Name = "checkBoxClientNumber";
            this.checkBoxClientNumber.UseVisualStyleBackColor = true;
            // 
            // checkBoxClientName
            // 
            resources.ApplyResources(this.checkBoxClientName, "checkBoxClientName");
            this.checkBoxClientName.Name = "checkBoxClientName";
            this.checkBoxClientName.UseVisualStyleBackColor = true;
            // 
            // checkBoxLastModified
            // 
            resources.ApplyResources(this.checkBoxLastModified, "checkBoxLastModified");
            this.checkBoxLastModified.Name = "checkBoxLastModified";
            this.checkBoxLastModified.UseVisualStyleBackColor = true;
            // 
            // checkBoxQuoteStatus
            // 
            resources.ApplyResources(this.checkBoxQuoteStatus, "checkBoxQuoteStatus");
            this.checkBoxQuoteStatus.Name = "checkBoxQuoteStatus";
            this.checkBoxQuoteStatus.UseVisualStyleBackColor = true;
            // 
            // checkBoxPONumber
            // 
            resources.ApplyResources(this.checkBoxPONumber, "checkBoxPONumber");
            this.checkBoxPONumber.Name = "checkBoxPONumber";
            this.checkBoxPONumber.UseVisualStyleBackColor = true;
            // 
            // checkBoxCreationDate
            // 
            resources.ApplyResources(this.checkBoxCreationDate, "checkBoxCreationDate");
            this.checkBoxCreationDate.Name = "checkBoxCreationDate";
            this.checkBoxCreationDate.UseVisualStyleBackColor = true;
            // 
            // checkBoxQuoteNumber
            // 
            resources.ApplyResources(this.checkBoxQuoteNumber, "checkBoxQuoteNumber");
            this.checkBoxQuoteNumber.Name = "checkBoxQuoteNumber";
            this.checkBoxQuoteNumber.UseVisualStyleBackColor = true;
            // 
            // checkBoxContactName
            // 
            resources.ApplyResources(this.checkBoxContactName, "checkBoxContactName");
            this.checkBoxContactName.Name = "checkBoxContactName";
            this.checkBoxContactName.UseVisualStyleBackColor = true;
            // 
            // checkBoxProjectName
            // 
            resources.ApplyResources(this.checkBoxProjectName, "checkBoxProjectName");
            this.checkBoxProjectName.Name = "checkBoxProjectName";
            this.checkBoxProjectName.UseVisualStyleBackColor = true;
            // 
            // checkBoxQuoteName
            // 
            resources.ApplyResources(this.checkBoxQuoteName, "checkBoxQuoteName");
            this.checkBoxQuoteName.Name = "checkBoxQuoteName";
            this.checkBoxQuoteName.UseVisualStyleBackColor = true;
            // 
            // groupBoxView
            // 
            this.groupBoxView.Controls.Add(this.comboBoxViews);
            this.groupBoxView.Controls.Add(this.labelView);
            resources.ApplyResources(this.groupBoxView, "groupBoxView");
            this.groupBoxView.Name = "groupBoxView";
            this.groupBoxView.TabStop = false;
            // 
            // comboBoxViews
            // 
            this.comboBoxViews.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxViews.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxViews, "comboBoxViews");
            this.comboBoxViews.Name = "comboBoxViews";
            this.comboBoxViews.SelectedIndexChanged += new System.EventHandler(this.comboBoxViews_SelectedIndexChanged);
            // 
            // labelView
            // 
            resources.ApplyResources(this.labelView, "labelView");
            this.labelView.Name = "labelView";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.buttonRestoreDefaults);
            this.pnlBottom.Controls.Add(this.butOK);
            this.pnlBottom.Controls.Add(this.butCancel);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // buttonRestoreDefaults
            // 
            resources.ApplyResources(this.buttonRestoreDefaults, "buttonRestoreDefaults");
            this.buttonRestoreDefaults.Name = "buttonRestoreDefaults";
            this.buttonRestoreDefaults.UseVisualStyleBackColor = true;
            this.buttonRestoreDefaults.Click += new System.EventHandler(this.buttonRestoreDefaults_Click);
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.UseVisualStyleBackColor = true;
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            this.butCancel.UseVisualStyleBackColor = true;
            // 
            // FormProjectGridDisplaySettings
            // 
            this.AcceptButton = this.butOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.groupBoxView);
            this.Controls.Add(this.groupBoxDisplayColumns);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormProjectGridDisplaySettings";
            this.ShowInTaskbar = false;
            this.groupBoxDisplayColumns.ResumeLayout(false);
            this.groupBoxDisplayColumns.PerformLayout();
            this.groupBoxView.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBoxDisplayColumns;
        private System.Windows.Forms.CheckBox checkBoxClientNumber;
        private System.Windows.Forms.CheckBox checkBoxClientName;
        private System.Windows.Forms.CheckBox checkBoxLastModified;
        private System.Windows.Forms.CheckBox checkBoxQuoteStatus;
        private System.Windows.Forms.CheckBox checkBoxPONumber;
        private System.Windows.Forms.CheckBox checkBoxCreationDate;
        private System.Windows.Forms.CheckBox checkBoxQuoteNumber;
        private System.Windows.Forms.CheckBox checkBoxContactName;
        private System.Windows.Forms.CheckBox checkBoxProjectName;
        private System.Windows.Forms.CheckBox checkBoxQuoteName;
        private System.Windows.Forms.GroupBox groupBoxView;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button buttonRestoreDefaults;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.ComboBox comboBoxViews;
        private System.Windows.Forms.Label labelView;
    }
}
