namespace ZALDETIA.CenterpointUI
{
    partial class FormEditWorkflowStatus
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditWorkflowStatus));
            this.textBoxStatusName = new System.Windows.Forms.TextBox();
            this.labelStatusName = new System.Windows.Forms.Label();
            this.labelStatusType = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.comboBoxStatusType = new System.Windows.Forms.ComboBox();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlButtons.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // textBoxStatusName
            // 
            resources.ApplyResources(this.textBoxStatusName, "textBoxStatusName");
            this.textBoxStatusName.Name = "textBoxStatusName";
            // 
            // labelStatusName
            // 
            resources.ApplyResources(this.labelStatusName, "labelStatusName");
            this.labelStatusName.Name = "labelStatusName";
            // 
            // labelStatusType
            // 
            resources.ApplyResources(this.labelStatusType, "labelStatusType");
            this.labelStatusType.Name = "labelStatusType";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // comboBoxStatusType
            // 
            this.comboBoxStatusType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxStatusType.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxStatusType, "comboBoxStatusType");
            this.comboBoxStatusType.Name = "comboBoxStatusType";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Controls.Add(this.btnOk);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.textBoxStatusName);
            this.pnlMain.Controls.Add(this.labelStatusName);
            this.pnlMain.Controls.Add(this.comboBoxStatusType);
            this.pnlMain.Controls.Add(this.labelStatusType);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // FormEditWorkflowStatus
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.MinimizeBox = false;
            this.Name = "FormEditWorkflowStatus";
            this.pnlButtons.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TextBox textBoxStatusName;
        private System.Windows.Forms.Label labelStatusName;
        private System.Windows.Forms.Label labelStatusType;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.ComboBox comboBoxStatusType;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlMain;
    }
}
