namespace ZALDETIA.QuoteManagement
{
    partial class FormReorderFlagDetails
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReorderFlagDetails));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.lblPreviousOrderNumber = new System.Windows.Forms.Label();
            this.txtPreviousOrderNumber = new System.Windows.Forms.TextBox();
            this.dgvLineItems = new System.Windows.Forms.DataGridView();
            this.LineNumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ItemNumberColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.DescriptionColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lblSerialNumber = new System.Windows.Forms.Label();
            this.txtSerialNumber = new System.Windows.Forms.TextBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.txtAdditionalComments = new System.Windows.Forms.TextBox();
            this.lblAdditionalComments = new System.Windows.Forms.Label();
            this.gbxRequesterInfo = new System.Windows.Forms.GroupBox();
            this.lblEmail = new System.Windows.Forms.Label();
            this.lblCellPhone = new System.Windows.Forms.Label();
            this.lblOfficePhone = new System.Windows.Forms.Label();
            this.txtEmail = new System.Windows.Forms.TextBox();
            this.txtCellPhone = new System.Windows.Forms.TextBox();
            this.txtOfficePhone = new System.Windows.Forms.TextBox();
            this.txtContactPerson = new System.Windows.Forms.TextBox();
            this.lblContactPerson = new System.Windows.Forms.Label();
            this.gbxPreviousLineItems = new System.Windows.Forms.GroupBox();
            this.btnSearchQuotes = new System.Windows.Forms.Button();
            this.gbxOtherPreviousLines = new System.Windows.Forms.GroupBox();
            this.dgvOtherPreviousLines = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.pnlSerialNumber = new System.Windows.Forms.Panel();
            this.pnlDefectDetails = new System.Windows.Forms.Panel();
            this.pnlDescriptions = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).BeginInit();
            this.gbxRequesterInfo.SuspendLayout();
            this.gbxPreviousLineItems.SuspendLayout();
            this.gbxOtherPreviousLines.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOtherPreviousLines)).BeginInit();
            this.pnlButtons.SuspendLayout();
            this.pnlSerialNumber.SuspendLayout();
            this.pnlDefectDetails.SuspendLayout();
            this.pnlDescriptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblPreviousOrderNumber
            // 
            resources.ApplyResources(this.lblPreviousOrderNumber, "lblPreviousOrderNumber");
            this.lblPreviousOrderNumber.Name = "lblPreviousOrderNumber";
            // 
            // txtPreviousOrderNumber
            // 
            resources.ApplyResources(this.txtPreviousOrderNumber, "txtPreviousOrderNumber");
            this.txtPreviousOrderNumber.Name = "txtPreviousOrderNumber";
            this.txtPreviousOrderNumber.Validating += new System.ComponentModel.CancelEventHandler(this.txtPreviousOrderNumber_Validating);
            // 
            // dgvLineItems
            // 
            this.dgvLineItems.AllowUserToResizeColumns = false;
            this.dgvLineItems.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen;
            this.dgvLineItems.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvLineItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvLineItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.LineNumberColumn,
            this.ItemNumberColumn,
            this.DescriptionColumn});
            resources.ApplyResources(this.dgvLineItems, "dgvLineItems");
            this.dgvLineItems.Name = "dgvLineItems";
            this.dgvLineItems.RowHeadersVisible = false;
            this.dgvLineItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvLineItems.SelectionChanged += new System.EventHandler(this.dgvLineItems_SelectionChanged);
            // 
            // LineNumberColumn
            // 
            this.LineNumberColumn.DataPropertyName = "LineNumberMajor";
            resources.ApplyResources(this.LineNumberColumn, "LineNumberColumn");
            this.LineNumberColumn.MaxInputLength = 5;
            this.LineNumberColumn.Name = "LineNumberColumn";
            // 
            // ItemNumberColumn
            // 
            this.ItemNumberColumn.DataPropertyName = "LineNumberMinor";
            resources.ApplyResources(this.ItemNumberColumn, "ItemNumberColumn");
            this.ItemNumberColumn.MaxInputLength = 5;
            this.ItemNumberColumn.Name = "ItemNumberColumn";
            // 
            // DescriptionColumn
            // 
            this.DescriptionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.DescriptionColumn.DataPropertyName = "Description";
            resources.ApplyResources(this.DescriptionColumn, "DescriptionColumn");
            this.DescriptionColumn.MaxInputLength = 50;
            this.DescriptionColumn.Name = "DescriptionColumn";
            // 
            // lblSerialNumber
            // 
            resources.ApplyResources(this.lblSerialNumber, "lblSerialNumber");
            this.lblSerialNumber.Name = "lblSerialNumber";
            // 
            // txtSerialNumber
            // 
            resources.ApplyResources(this.txtSerialNumber, "txtSerialNumber");
            this.txtSerialNumber.Name = "txtSerialNumber";
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // txtAdditionalComments
            // 
            resources.ApplyResources(this.txtAdditionalComments, "txtAdditionalComments");
            this.txtAdditionalComments.Name = "txtAdditionalComments";
            // 
            // lblAdditionalComments
            // 
            resources.ApplyResources(this.lblAdditionalComments, "lblAdditionalComments");
            this.lblAdditionalComments.Name = "lblAdditionalComments";
            // 
            // gbxRequesterInfo
            // 
            this.gbxRequesterInfo.Controls.Add(this.lblEmail);
            this.gbxRequesterInfo.Controls.Add(this.lblCellPhone);
            this.gbxRequesterInfo.Controls.Add(this.lblOfficePhone);
            this.gbxRequesterInfo.Controls.Add(this.txtEmail);
            this.gbxRequesterInfo.Controls.Add(this.txtCellPhone);
            this.gbxRequesterInfo.Controls.Add(this.txtOfficePhone);
            this.gbxRequesterInfo.Controls.Add(this.txtContactPerson);
            this.gbxRequesterInfo.Controls.Add(this.lblContactPerson);
            resources.ApplyResources(this.gbxRequesterInfo, "gbxRequesterInfo");
            this.gbxRequesterInfo.Name = "gbxRequesterInfo";
            this.gbxRequesterInfo.TabStop = false;
            // 
            // lblEmail
            // 
            resources.ApplyResources(this.lblEmail, "lblEmail");
            this.lblEmail.Name = "lblEmail";
            // 
            // lblCellPhone
            // 
            resources.ApplyResources(this.lblCellPhone, "lblCellPhone");
            this.lblCellPhone.Name = "lblCellPhone";
            // 
            // lblOfficePhone
            // 
            resources.ApplyResources(this.lblOfficePhone, "lblOfficePhone");
            this.lblOfficePhone.Name = "lblOfficePhone";
            // 
            // txtEmail
            // 
            resources.ApplyResources(this.txtEmail, "txtEmail");
            this.txtEmail.Name = "txtEmail";
            // 
            // txtCellPhone
            // 
            resources.ApplyResources(this.txtCellPhone, "txtCellPhone");
            this.txtCellPhone.Name = "txtCellPhone";
            // 
            // txtOfficePhone
            // 
            resources.ApplyResources(this.txtOfficePhone, "txtOfficePhone");
            this.txtOfficePhone.Name = "txtOfficePhone";
            // 
            // txtContactPerson
            // 
            resources.ApplyResources(this.txtContactPerson, "txtContactPerson");
            this.txtContactPerson.Name = "txtContactPerson";
            // 
            // lblContactPerson
            // 
            resources.ApplyResources(this.lblContactPerson, "lblContactPerson");
            this.lblContactPerson.Name = "lblContactPerson";
            // 
            // gbxPreviousLineItems
            // 
            this.gbxPreviousLineItems.Controls.Add(this.dgvLineItems);
            resources.ApplyResources(this.gbxPreviousLineItems, "gbxPreviousLineItems");
            this.gbxPreviousLineItems.Name = "gbxPreviousLineItems";
            this.gbxPreviousLineItems.TabStop = false;
            // 
            // btnSearchQuotes
            // 
            resources.ApplyResources(this.btnSearchQuotes, "btnSearchQuotes");
            this.btnSearchQuotes.Name = "btnSearchQuotes";
            this.btnSearchQuotes.UseVisualStyleBackColor = true;
            this.btnSearchQuotes.Click += new System.EventHandler(this.btnSearchQuotes_Click);
            // 
            // gbxOtherPreviousLines
            // 
            this.gbxOtherPreviousLines.Controls.Add(this.dgvOtherPreviousLines);
            resources.ApplyResources(this.gbxOtherPreviousLines, "gbxOtherPreviousLines");
            this.gbxOtherPreviousLines.Name = "gbxOtherPreviousLines";
            this.gbxOtherPreviousLines.TabStop = false;
            // 
            // dgvOtherPreviousLines
            // 
            this.dgvOtherPreviousLines.AllowUserToAddRows = false;
            this.dgvOtherPreviousLines.AllowUserToDeleteRows = false;
            this.dgvOtherPreviousLines.AllowUserToResizeColumns = false;
            this.dgvOtherPreviousLines.AllowUserToResizeRows = false;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.PaleGreen;
            this.dgvOtherPreviousLines.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvOtherPreviousLines.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvOtherPreviousLines.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewTextBoxColumn2});
            resources.ApplyResources(this.dgvOtherPreviousLines, "dgvOtherPreviousLines");
            this.dgvOtherPreviousLines.Name = "dgvOtherPreviousLines";
            this.dgvOtherPreviousLines.ReadOnly = true;
            this.dgvOtherPreviousLines.RowHeadersVisible = false;
            this.dgvOtherPreviousLines.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.MaxInputLength = 50;
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "LineNumberMajor";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.MaxInputLength = 5;
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn2.DataPropertyName = "LineNumberMinor";
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.MaxInputLength = 5;
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnHelp
            // 
            resources.ApplyResources(this.btnHelp, "btnHelp");
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // pnlSerialNumber
            // 
            this.pnlSerialNumber.Controls.Add(this.txtSerialNumber);
            this.pnlSerialNumber.Controls.Add(this.lblSerialNumber);
            resources.ApplyResources(this.pnlSerialNumber, "pnlSerialNumber");
            this.pnlSerialNumber.Name = "pnlSerialNumber";
            // 
            // pnlDefectDetails
            // 
            this.pnlDefectDetails.Controls.Add(this.pnlDescriptions);
            this.pnlDefectDetails.Controls.Add(this.pnlSerialNumber);
            resources.ApplyResources(this.pnlDefectDetails, "pnlDefectDetails");
            this.pnlDefectDetails.Name = "pnlDefectDetails";
            // 
            // pnlDescriptions
            // 
            this.pnlDescriptions.Controls.Add(this.lblDescription);
            this.pnlDescriptions.Controls.Add(this.txtDescription);
            this.pnlDescriptions.Controls.Add(this.lblAdditionalComments);
            this.pnlDescriptions.Controls.Add(this.txtAdditionalComments);
            resources.ApplyResources(this.pnlDescriptions, "pnlDescriptions");
            this.pnlDescriptions.Name = "pnlDescriptions";
            // 
            // FormReorderFlagDetails
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.gbxOtherPreviousLines);
            this.Controls.Add(this.btnSearchQuotes);
            this.Controls.Add(this.gbxPreviousLineItems);
            this.Controls.Add(this.gbxRequesterInfo);
            this.Controls.Add(this.txtPreviousOrderNumber);
            this.Controls.Add(this.lblPreviousOrderNumber);
            this.Controls.Add(this.pnlDefectDetails);
            this.Name = "FormReorderFlagDetails";
            this.Load += new System.EventHandler(this.FormReorderFlagDetails_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).EndInit();
            this.gbxRequesterInfo.ResumeLayout(false);
            this.gbxRequesterInfo.PerformLayout();
            this.gbxPreviousLineItems.ResumeLayout(false);
            this.gbxOtherPreviousLines.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOtherPreviousLines)).EndInit();
            this.pnlButtons.ResumeLayout(false);
            this.pnlSerialNumber.ResumeLayout(false);
            this.pnlSerialNumber.PerformLayout();
            this.pnlDefectDetails.ResumeLayout(false);
            this.pnlDescriptions.ResumeLayout(false);
            this.pnlDescriptions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label lblPreviousOrderNumber;
        private System.Windows.Forms.TextBox txtPreviousOrderNumber;
        private System.Windows.Forms.DataGridView dgvLineItems;
        private System.Windows.Forms.DataGridViewTextBoxColumn LineNumberColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn ItemNumberColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn DescriptionColumn;
        private System.Windows.Forms.Label lblSerialNumber;
        private System.Windows.Forms.TextBox txtSerialNumber;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.TextBox txtAdditionalComments;
        private System.Windows.Forms.Label lblAdditionalComments;
        private System.Windows.Forms.GroupBox gbxRequesterInfo;
        private System.Windows.Forms.Label lblContactPerson;
        private System.Windows.Forms.Label lblEmail;
        private System.Windows.Forms.Label lblCellPhone;
        private System.Windows.Forms.Label lblOfficePhone;
        private System.Windows.Forms.TextBox txtEmail;
        private System.Windows.Forms.TextBox txtCellPhone;
        private System.Windows.Forms.TextBox txtOfficePhone;
        private System.Windows.Forms.TextBox txtContactPerson;
        private System.Windows.Forms.GroupBox gbxPreviousLineItems;
        private System.Windows.Forms.Button btnSearchQuotes;
        private System.Windows.Forms.GroupBox gbxOtherPreviousLines;
        private System.Windows.Forms.DataGridView dgvOtherPreviousLines;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.Panel pnlSerialNumber;
        private System.Windows.Forms.Panel pnlDefectDetails;
        private System.Windows.Forms.Panel pnlDescriptions;
    }
}
