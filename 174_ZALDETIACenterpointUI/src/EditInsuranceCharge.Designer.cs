namespace ZALDETIA.CenterpointUI
{
    partial class EditInsuranceCharge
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditInsuranceCharge));
            this.pnlActions = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlInsurance = new System.Windows.Forms.Panel();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.lblPercent = new System.Windows.Forms.Label();
            this.lblDollars = new System.Windows.Forms.Label();
            this.chkIncludeAllLines = new System.Windows.Forms.CheckBox();
            this.lblIncludedLines = new System.Windows.Forms.Label();
            this.lblIncludedCharges = new System.Windows.Forms.Label();
            this.lblRatePercentage = new System.Windows.Forms.Label();
            this.lblRateFlat = new System.Windows.Forms.Label();
            this.dgvIncludedLines = new System.Windows.Forms.DataGridView();
            this.colIncluded = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlIncludedCharges = new System.Windows.Forms.FlowLayoutPanel();
            this.chkIncludeFreight = new System.Windows.Forms.CheckBox();
            this.chkIncludeLabor = new System.Windows.Forms.CheckBox();
            this.chkIncludeTaxes = new System.Windows.Forms.CheckBox();
            this.chkIncludeSetup = new System.Windows.Forms.CheckBox();
            this.chkIncludeInstall = new System.Windows.Forms.CheckBox();
            this.chkIncludeValueAdd = new System.Windows.Forms.CheckBox();
            this.lblRateSeparator = new System.Windows.Forms.Label();
            this.txtRateFlat = new System.Windows.Forms.TextBox();
            this.lblRate = new System.Windows.Forms.Label();
            this.rbtnFlat = new System.Windows.Forms.RadioButton();
            this.txtRatePercentage = new System.Windows.Forms.TextBox();
            this.rtxtDescription = new System.Windows.Forms.RichTextBox();
            this.lblNotes = new System.Windows.Forms.Label();
            this.rbtnPct = new System.Windows.Forms.RadioButton();
            this.cboRateType = new System.Windows.Forms.ComboBox();
            this.lblRateType = new System.Windows.Forms.Label();
            this.errInsurance = new System.Windows.Forms.ErrorProvider(this.components);
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlActions.SuspendLayout();
            this.pnlInsurance.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvIncludedLines)).BeginInit();
            this.pnlIncludedCharges.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errInsurance)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlActions
            // 
            this.pnlActions.Controls.Add(this.btnAccept);
            this.pnlActions.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlActions, "pnlActions");
            this.pnlActions.Name = "pnlActions";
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
            // pnlInsurance
            // 
            this.pnlInsurance.Controls.Add(this.txtName);
            this.pnlInsurance.Controls.Add(this.lblName);
            this.pnlInsurance.Controls.Add(this.lblPercent);
            this.pnlInsurance.Controls.Add(this.lblDollars);
            this.pnlInsurance.Controls.Add(this.chkIncludeAllLines);
            this.pnlInsurance.Controls.Add(this.lblIncludedLines);
            this.pnlInsurance.Controls.Add(this.lblIncludedCharges);
            this.pnlInsurance.Controls.Add(this.lblRatePercentage);
            this.pnlInsurance.Controls.Add(this.lblRateFlat);
            this.pnlInsurance.Controls.Add(this.dgvIncludedLines);
            this.pnlInsurance.Controls.Add(this.pnlIncludedCharges);
            this.pnlInsurance.Controls.Add(this.lblRateSeparator);
            this.pnlInsurance.Controls.Add(this.txtRateFlat);
            this.pnlInsurance.Controls.Add(this.lblRate);
            this.pnlInsurance.Controls.Add(this.rbtnFlat);
            this.pnlInsurance.Controls.Add(this.txtRatePercentage);
            this.pnlInsurance.Controls.Add(this.rtxtDescription);
            this.pnlInsurance.Controls.Add(this.lblNotes);
            this.pnlInsurance.Controls.Add(this.rbtnPct);
            this.pnlInsurance.Controls.Add(this.cboRateType);
            this.pnlInsurance.Controls.Add(this.lblRateType);
            resources.ApplyResources(this.pnlInsurance, "pnlInsurance");
            this.pnlInsurance.Name = "pnlInsurance";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblPercent
            // 
            resources.ApplyResources(this.lblPercent, "lblPercent");
            this.lblPercent.Name = "lblPercent";
            // 
            // lblDollars
            // 
            resources.ApplyResources(this.lblDollars, "lblDollars");
            this.lblDollars.Name = "lblDollars";
            // 
            // chkIncludeAllLines
            // 
            resources.ApplyResources(this.chkIncludeAllLines, "chkIncludeAllLines");
            this.chkIncludeAllLines.Checked = true;
            this.chkIncludeAllLines.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeAllLines.Name = "chkIncludeAllLines";
            this.chkIncludeAllLines.UseVisualStyleBackColor = true;
            this.chkIncludeAllLines.CheckedChanged += new System.EventHandler(this.chkIncludeAllLines_CheckedChanged);
            // 
            // lblIncludedLines
            // 
            resources.ApplyResources(this.lblIncludedLines, "lblIncludedLines");
            this.lblIncludedLines.Name = "lblIncludedLines";
            // 
            // lblIncludedCharges
            // 
            resources.ApplyResources(this.lblIncludedCharges, "lblIncludedCharges");
            this.lblIncludedCharges.Name = "lblIncludedCharges";
            // 
            // lblRatePercentage
            // 
            resources.ApplyResources(this.lblRatePercentage, "lblRatePercentage");
            this.lblRatePercentage.Name = "lblRatePercentage";
            // 
            // lblRateFlat
            // 
            resources.ApplyResources(this.lblRateFlat, "lblRateFlat");
            this.lblRateFlat.Name = "lblRateFlat";
            // 
            // dgvIncludedLines
            // 
            this.dgvIncludedLines.AllowUserToAddRows = false;
            this.dgvIncludedLines.AllowUserToDeleteRows = false;
            resources.ApplyResources(this.dgvIncludedLines, "dgvIncludedLines");
            this.dgvIncludedLines.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvIncludedLines.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvIncludedLines.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colIncluded,
            this.colLineNumber,
            this.colDescription});
            this.dgvIncludedLines.MultiSelect = false;
            this.dgvIncludedLines.Name = "dgvIncludedLines";
            this.dgvIncludedLines.RowHeadersVisible = false;
            this.dgvIncludedLines.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvIncludedLines.CellContentDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvIncludedLines_CellContentClickOrDoubleClick);
            this.dgvIncludedLines.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvIncludedLines_CellContentClickOrDoubleClick);
            // 
            // colIncluded
            // 
            this.colIncluded.FillWeight = 22F;
            resources.ApplyResources(this.colIncluded, "colIncluded");
            this.colIncluded.Name = "colIncluded";
            // 
            // colLineNumber
            // 
            this.colLineNumber.FillWeight = 35F;
            resources.ApplyResources(this.colLineNumber, "colLineNumber");
            this.colLineNumber.Name = "colLineNumber";
            this.colLineNumber.ReadOnly = true;
            // 
            // colDescription
            // 
            this.colDescription.FillWeight = 60F;
            resources.ApplyResources(this.colDescription, "colDescription");
            this.colDescription.Name = "colDescription";
            this.colDescription.ReadOnly = true;
            // 
            // pnlIncludedCharges
            // 
            resources.ApplyResources(this.pnlIncludedCharges, "pnlIncludedCharges");
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeFreight);
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeLabor);
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeTaxes);
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeSetup);
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeInstall);
            this.pnlIncludedCharges.Controls.Add(this.chkIncludeValueAdd);
            this.pnlIncludedCharges.Name = "pnlIncludedCharges";
            // 
            // chkIncludeFreight
            // 
            resources.ApplyResources(this.chkIncludeFreight, "chkIncludeFreight");
            this.chkIncludeFreight.Checked = true;
            this.chkIncludeFreight.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeFreight.Name = "chkIncludeFreight";
            this.chkIncludeFreight.UseVisualStyleBackColor = true;
            // 
            // chkIncludeLabor
            // 
            resources.ApplyResources(this.chkIncludeLabor, "chkIncludeLabor");
            this.chkIncludeLabor.Checked = true;
            this.chkIncludeLabor.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeLabor.Name = "chkIncludeLabor";
            this.chkIncludeLabor.UseVisualStyleBackColor = true;
            // 
            // chkIncludeTaxes
            // 
            resources.ApplyResources(this.chkIncludeTaxes, "chkIncludeTaxes");
            this.chkIncludeTaxes.Checked = true;
            this.chkIncludeTaxes.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeTaxes.Name = "chkIncludeTaxes";
            this.chkIncludeTaxes.UseVisualStyleBackColor = true;
            // 
            // chkIncludeSetup
            // 
            resources.ApplyResources(this.chkIncludeSetup, "chkIncludeSetup");
            this.chkIncludeSetup.Checked = true;
            this.chkIncludeSetup.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeSetup.Name = "chkIncludeSetup";
            this.chkIncludeSetup.UseVisualStyleBackColor = true;
            // 
            // chkIncludeInstall
            // 
            resources.ApplyResources(this.chkIncludeInstall, "chkIncludeInstall");
            this.chkIncludeInstall.Checked = true;
            this.chkIncludeInstall.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeInstall.Name = "chkIncludeInstall";
            this.chkIncludeInstall.UseVisualStyleBackColor = true;
            // 
            // chkIncludeValueAdd
            // 
            resources.ApplyResources(this.chkIncludeValueAdd, "chkIncludeValueAdd");
            this.chkIncludeValueAdd.Checked = true;
            this.chkIncludeValueAdd.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkIncludeValueAdd.Name = "chkIncludeValueAdd";
            this.chkIncludeValueAdd.UseVisualStyleBackColor = true;
            // 
            // lblRateSeparator
            // 
            resources.ApplyResources(this.lblRateSeparator, "lblRateSeparator");
            this.lblRateSeparator.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRateSeparator.Name = "lblRateSeparator";
            // 
            // txtRateFlat
            // 
            resources.ApplyResources(this.txtRateFlat, "txtRateFlat");
            this.txtRateFlat.Name = "txtRateFlat";
            this.txtRateFlat.TextChanged += new System.EventHandler(this.txtRateFlat_TextChanged);
            this.txtRateFlat.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtRate_KeyPress);
            // 
            // lblRate
            // 
            resources.ApplyResources(this.lblRate, "lblRate");
            this.lblRate.Name = "lblRate";
            // 
            // rbtnFlat
            // 
            resources.ApplyResources(this.rbtnFlat, "rbtnFlat");
            this.rbtnFlat.Name = "rbtnFlat";
            this.rbtnFlat.UseVisualStyleBackColor = true;
            // 
            // txtRatePercentage
            // 
            resources.ApplyResources(this.txtRatePercentage, "txtRatePercentage");
            this.txtRatePercentage.Name = "txtRatePercentage";
            this.txtRatePercentage.TextChanged += new System.EventHandler(this.txtRatePercentage_TextChanged);
            this.txtRatePercentage.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtRate_KeyPress);
            // 
            // rtxtDescription
            // 
            resources.ApplyResources(this.rtxtDescription, "rtxtDescription");
            this.rtxtDescription.Name = "rtxtDescription";
            // 
            // lblNotes
            // 
            resources.ApplyResources(this.lblNotes, "lblNotes");
            this.lblNotes.Name = "lblNotes";
            // 
            // rbtnPct
            // 
            resources.ApplyResources(this.rbtnPct, "rbtnPct");
            this.rbtnPct.Checked = true;
            this.rbtnPct.Name = "rbtnPct";
            this.rbtnPct.TabStop = true;
            this.rbtnPct.UseVisualStyleBackColor = true;
            this.rbtnPct.CheckedChanged += new System.EventHandler(this.rbtnPct_CheckedChanged);
            // 
            // cboRateType
            // 
            resources.ApplyResources(this.cboRateType, "cboRateType");
            this.cboRateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboRateType.FormattingEnabled = true;
            this.cboRateType.Name = "cboRateType";
            // 
            // lblRateType
            // 
            resources.ApplyResources(this.lblRateType, "lblRateType");
            this.lblRateType.Name = "lblRateType";
            // 
            // errInsurance
            // 
            this.errInsurance.ContainerControl = this;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.FillWeight = 40F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.FillWeight = 60F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // EditInsuranceCharge
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlInsurance);
            this.Controls.Add(this.pnlActions);
            this.HelpButton = true;
            this.MinimizeBox = false;
            this.Name = "EditInsuranceCharge";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Load += new System.EventHandler(this.EditInsuranceCharge_Load);
            this.pnlActions.ResumeLayout(false);
            this.pnlInsurance.ResumeLayout(false);
            this.pnlInsurance.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvIncludedLines)).EndInit();
            this.pnlIncludedCharges.ResumeLayout(false);
            this.pnlIncludedCharges.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errInsurance)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlActions;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.RichTextBox rtxtDescription;
        private System.Windows.Forms.ComboBox cboRateType;
        private System.Windows.Forms.Label lblRateType;
        private System.Windows.Forms.TextBox txtRatePercentage;
        private System.Windows.Forms.RadioButton rbtnPct;
        private System.Windows.Forms.Label lblRate;
        private System.Windows.Forms.FlowLayoutPanel pnlIncludedCharges;
        private System.Windows.Forms.CheckBox chkIncludeFreight;
        private System.Windows.Forms.CheckBox chkIncludeLabor;
        private System.Windows.Forms.CheckBox chkIncludeSetup;
        private System.Windows.Forms.CheckBox chkIncludeInstall;
        private System.Windows.Forms.CheckBox chkIncludeValueAdd;
        private System.Windows.Forms.DataGridView dgvIncludedLines;
        private System.Windows.Forms.Panel pnlInsurance;
        private System.Windows.Forms.Label lblNotes;
        private System.Windows.Forms.TextBox txtRateFlat;
        private System.Windows.Forms.RadioButton rbtnFlat;
        private System.Windows.Forms.Label lblRateSeparator;
        private System.Windows.Forms.Label lblRateFlat;
        private System.Windows.Forms.Label lblRatePercentage;
        private System.Windows.Forms.Label lblIncludedLines;
        private System.Windows.Forms.Label lblIncludedCharges;
        private System.Windows.Forms.CheckBox chkIncludeAllLines;
        private System.Windows.Forms.CheckBox chkIncludeTaxes;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.ErrorProvider errInsurance;
        private System.Windows.Forms.Label lblPercent;
        private System.Windows.Forms.Label lblDollars;
        private System.Windows.Forms.DataGridViewCheckBoxColumn colIncluded;
        private System.Windows.Forms.DataGridViewTextBoxColumn colLineNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDescription;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
    }
}
