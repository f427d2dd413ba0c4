namespace ZALDETIA.CenterpointUI
{
    partial class FormManageAttributeSignOffDisclaimer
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.CenterpointUI.FormManageAttributeSignOffDisclaimer));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlDisclaimer = new System.Windows.Forms.Panel();
            this.txtDisclaimer = new System.Windows.Forms.TextBox();
            this.pnlButtons.SuspendLayout();
            this.pnlDisclaimer.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnDelete);
            this.pnlButtons.Controls.Add(this.btnSave);
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnDelete
            // 
            resources.ApplyResources(this.btnDelete, "btnDelete");
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // pnlDisclaimer
            // 
            resources.ApplyResources(this.pnlDisclaimer, "pnlDisclaimer");
            this.pnlDisclaimer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pnlDisclaimer.Controls.Add(this.txtDisclaimer);
            this.pnlDisclaimer.Name = "pnlDisclaimer";
            // 
            // txtDisclaimer
            // 
            this.txtDisclaimer.AcceptsReturn = true;
            resources.ApplyResources(this.txtDisclaimer, "txtDisclaimer");
            this.txtDisclaimer.Name = "txtDisclaimer";
            // 
            // FormManageAttributeSignOffDisclaimer
            // 
            this.AcceptButton = this.btnClose;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlDisclaimer);
            this.Controls.Add(this.pnlButtons);
            this.Name = "FormManageAttributeSignOffDisclaimer";
            this.ShowInTaskbar = false;
            this.pnlButtons.ResumeLayout(false);
            this.pnlDisclaimer.ResumeLayout(false);
            this.pnlDisclaimer.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel pnlDisclaimer;
        private System.Windows.Forms.TextBox txtDisclaimer;
    }
}
