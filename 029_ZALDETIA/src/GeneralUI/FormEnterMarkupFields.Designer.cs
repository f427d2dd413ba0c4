namespace ZALDETIA.GeneralUI
{
    partial class FormEnterMarkupFields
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEnterMarkupFields));
            this.lblMarkupPercentage = new System.Windows.Forms.Label();
            this.txtMarkupPercentage = new System.Windows.Forms.TextBox();
            this.txtMarkupAmount = new System.Windows.Forms.TextBox();
            this.lblMarkupAmount = new System.Windows.Forms.Label();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblMarkupPercentage
            // 
            resources.ApplyResources(this.lblMarkupPercentage, "lblMarkupPercentage");
            this.lblMarkupPercentage.Name = "lblMarkupPercentage";
            // 
            // txtMarkupPercentage
            // 
            resources.ApplyResources(this.txtMarkupPercentage, "txtMarkupPercentage");
            this.txtMarkupPercentage.Name = "txtMarkupPercentage";
            // 
            // txtMarkupAmount
            // 
            resources.ApplyResources(this.txtMarkupAmount, "txtMarkupAmount");
            this.txtMarkupAmount.Name = "txtMarkupAmount";
            // 
            // lblMarkupAmount
            // 
            resources.ApplyResources(this.lblMarkupAmount, "lblMarkupAmount");
            this.lblMarkupAmount.Name = "lblMarkupAmount";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormEnterMarkupFields
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.txtMarkupAmount);
            this.Controls.Add(this.lblMarkupAmount);
            this.Controls.Add(this.txtMarkupPercentage);
            this.Controls.Add(this.lblMarkupPercentage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormEnterMarkupFields";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label lblMarkupPercentage;
        private System.Windows.Forms.TextBox txtMarkupPercentage;
        private System.Windows.Forms.TextBox txtMarkupAmount;
        private System.Windows.Forms.Label lblMarkupAmount;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
    }
}
