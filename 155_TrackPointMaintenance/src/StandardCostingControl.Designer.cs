using System;
using System.Collections.Generic;
using System.Data;

namespace TrackPointMaintenance
{
    partial class StandardCostingControl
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

        private System.Windows.Forms.DataGridView dgvStandardCosting;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.DataGridViewTextBoxColumn chStandardCost;
        private ZALDETIA.CommonLibrary.CalendarColumn chEffectiveDate;
        private System.Windows.Forms.DataGridViewTextBoxColumn chID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chItemMasterID;
        private System.Data.DataSet m_dsTrackPoint;
        private System.Windows.Forms.BindingSource m_bsStandardCosting;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.dgvStandardCosting = new System.Windows.Forms.DataGridView();
            this.chStandardCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chEffectiveDate = new ZALDETIA.CommonLibrary.CalendarColumn();
            this.chID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chItemMasterID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.lblMessage = new System.Windows.Forms.Label();
            this.pnlTop = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.dgvStandardCosting)).BeginInit();
            this.pnlBottom.SuspendLayout();
            this.pnlTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvStandardCosting
            // 
            this.dgvStandardCosting.AllowUserToResizeRows = false;
            this.dgvStandardCosting.BackgroundColor = System.Drawing.Color.White;
            this.dgvStandardCosting.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dgvStandardCosting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvStandardCosting.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chStandardCost,
            this.chEffectiveDate,
            this.chID,
            this.chItemMasterID});
            this.dgvStandardCosting.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvStandardCosting.Location = new System.Drawing.Point(0, 0);
            this.dgvStandardCosting.Name = "dgvStandardCosting";
            this.dgvStandardCosting.Size = new System.Drawing.Size(632, 133);
            this.dgvStandardCosting.TabIndex = 4;
            this.dgvStandardCosting.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvStandardCosting_CellFormatting);
            this.dgvStandardCosting.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvStandardCosting_CellValidating);
            this.dgvStandardCosting.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvStandardCosting_DataError);
            // 
            // chStandardCost
            // 
            this.chStandardCost.DataPropertyName = "StandardCost";
            this.chStandardCost.HeaderText = "Standard Cost";
            this.chStandardCost.Name = "chStandardCost";
            this.chStandardCost.Width = 95;
            // 
            // chEffectiveDate
            // 
            this.chEffectiveDate.DataPropertyName = "EffectiveDate";
            this.chEffectiveDate.HeaderText = "Effective Date";
            this.chEffectiveDate.MaxDate = new System.DateTime(((long)(0)));
            this.chEffectiveDate.MinDate = new System.DateTime(((long)(0)));
            this.chEffectiveDate.Name = "chEffectiveDate";
            this.chEffectiveDate.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.chEffectiveDate.ShowCheckbox = false;
            this.chEffectiveDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chID
            // 
            this.chID.DataPropertyName = "ID";
            this.chID.HeaderText = "ID";
            this.chID.Name = "chID";
            this.chID.ReadOnly = true;
            this.chID.Visible = false;
            // 
            // chItemMasterID
            // 
            this.chItemMasterID.DataPropertyName = "ItemMasterID";
            this.chItemMasterID.HeaderText = "ItemMasterID";
            this.chItemMasterID.Name = "chItemMasterID";
            this.chItemMasterID.ReadOnly = true;
            this.chItemMasterID.Visible = false;
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.lblMessage);
            this.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottom.Location = new System.Drawing.Point(0, 133);
            this.pnlBottom.Name = "pnlBottom";
            this.pnlBottom.Size = new System.Drawing.Size(632, 17);
            this.pnlBottom.TabIndex = 5;
            // 
            // lblMessage
            // 
            this.lblMessage.AutoSize = true;
            this.lblMessage.Location = new System.Drawing.Point(3, 3);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(243, 13);
            this.lblMessage.TabIndex = 0;
            this.lblMessage.Text = "*Only 1 standard cost per effective date is allowed";
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.dgvStandardCosting);
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlTop.Location = new System.Drawing.Point(0, 0);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(632, 133);
            this.pnlTop.TabIndex = 6;
            // 
            // StandardCostingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.pnlBottom);
            this.Name = "StandardCostingControl";
            this.Size = new System.Drawing.Size(632, 150);
            ((System.ComponentModel.ISupportInitialize)(this.dgvStandardCosting)).EndInit();
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.pnlTop.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
