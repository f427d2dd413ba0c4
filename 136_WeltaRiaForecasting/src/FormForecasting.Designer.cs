using System.Windows.Forms;
using System.Drawing;
using ForecastingResources;
namespace WeltaRia.Forecasting
{
    partial class FormForecasting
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.Forecasting.FormForecasting));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.grdForecast = new System.Windows.Forms.DataGridView();
            this.colCheckbox = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colQuoteNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colQuoteName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.lblNote = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.grdForecast)).BeginInit();
            this.SuspendLayout();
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
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
            // 
            // grdForecast
            // 
            this.grdForecast.AllowUserToAddRows = false;
            this.grdForecast.AllowUserToDeleteRows = false;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.PaleGreen;
            this.grdForecast.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle2;
            this.grdForecast.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdForecast.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colCheckbox,
            this.colQuoteNumber,
            this.colQuoteName});
            resources.ApplyResources(this.grdForecast, "grdForecast");
            this.grdForecast.Name = "grdForecast";
            this.grdForecast.RowHeadersVisible = false;
            this.grdForecast.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.grdForecast_DataError);
            this.grdForecast.NewRowNeeded += new System.Windows.Forms.DataGridViewRowEventHandler(this.grdForecast_NewRowNeeded);
            this.grdForecast.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.grdForecast_CellContentClick);
            // 
            // colCheckbox
            // 
            this.colCheckbox.FlatStyle = System.Windows.Forms.FlatStyle.System;
            resources.ApplyResources(this.colCheckbox, "colCheckbox");
            this.colCheckbox.Name = "colCheckbox";
            // 
            // colQuoteNumber
            // 
            resources.ApplyResources(this.colQuoteNumber, "colQuoteNumber");
            this.colQuoteNumber.Name = "colQuoteNumber";
            this.colQuoteNumber.ReadOnly = true;
            // 
            // colQuoteName
            // 
            this.colQuoteName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colQuoteName, "colQuoteName");
            this.colQuoteName.Name = "colQuoteName";
            this.colQuoteName.ReadOnly = true;
            // 
            // lblNote
            // 
            resources.ApplyResources(this.lblNote, "lblNote");
            this.lblNote.Name = "lblNote";
            // 
            // FormForecasting
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.lblNote);
            this.Controls.Add(this.grdForecast);
            this.Controls.Add(this.lblInstructions);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormForecasting";
            ((System.ComponentModel.ISupportInitialize)(this.grdForecast)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Button btnAccept;
        private Button btnCancel;
        private Label lblInstructions;
        private DataGridView grdForecast;
        private DataGridViewCheckBoxColumn colCheckbox;
        private DataGridViewTextBoxColumn colQuoteNumber;
        private DataGridViewTextBoxColumn colQuoteName;
        private Label lblNote;
    }
}
