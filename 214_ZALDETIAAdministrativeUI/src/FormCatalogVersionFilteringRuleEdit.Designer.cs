namespace ZALDETIA.AdministrativeUI
{
    partial class FormCatalogVersionFilteringRuleEdit
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label lblTargetVersion;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ComboBox cboVersion;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlIGridControl;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.DateTimePicker dtpEndDate;
        private System.Windows.Forms.DateTimePicker dtpStartDate;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCatalogVersionFilteringRuleEdit));
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblTargetVersion = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.dtpEndDate = new System.Windows.Forms.DateTimePicker();
            this.dtpStartDate = new System.Windows.Forms.DateTimePicker();
            this.cboVersion = new System.Windows.Forms.ComboBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlIGridControl = new System.Windows.Forms.Panel();
            this.ctrlCGHierarchy = new CtrlClientGroupingHierarchy();
            this.panel2.SuspendLayout();
            this.pnlIGridControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // lblTargetVersion
            // 
            resources.ApplyResources(this.lblTargetVersion, "lblTargetVersion");
            this.lblTargetVersion.Name = "lblTargetVersion";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.dtpEndDate);
            this.panel2.Controls.Add(this.dtpStartDate);
            this.panel2.Controls.Add(this.cboVersion);
            this.panel2.Controls.Add(this.lblTargetVersion);
            this.panel2.Controls.Add(this.label2);
            this.panel2.Controls.Add(this.label3);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // dtpEndDate
            // 
            this.dtpEndDate.Checked = false;
            resources.ApplyResources(this.dtpEndDate, "dtpEndDate");
            this.dtpEndDate.Name = "dtpEndDate";
            this.dtpEndDate.ShowCheckBox = true;
            // 
            // dtpStartDate
            // 
            resources.ApplyResources(this.dtpStartDate, "dtpStartDate");
            this.dtpStartDate.Name = "dtpStartDate";
            // 
            // cboVersion
            // 
            this.cboVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboVersion.FormattingEnabled = true;
            resources.ApplyResources(this.cboVersion, "cboVersion");
            this.cboVersion.Name = "cboVersion";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlIGridControl
            // 
            this.pnlIGridControl.Controls.Add(this.btnCancel);
            this.pnlIGridControl.Controls.Add(this.btnSave);
            this.pnlIGridControl.Controls.Add(this.ctrlCGHierarchy);
            resources.ApplyResources(this.pnlIGridControl, "pnlIGridControl");
            this.pnlIGridControl.MinimumSize = new System.Drawing.Size(570, 404);
            this.pnlIGridControl.Name = "pnlIGridControl";
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = ZALDETIA.CommonLibrary.ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // FormCatalogVersionFilteringRuleEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlIGridControl);
            this.Controls.Add(this.panel2);
            this.Name = "FormCatalogVersionFilteringRuleEdit";
            this.ShowInTaskbar = false;
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.pnlIGridControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
