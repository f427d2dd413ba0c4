namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingOffsetListingControl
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.dgvOffsets = new System.Windows.Forms.DataGridView();
            this.colmOffsetType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colmOffset = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lblListingHeader = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dgvOffsets)).BeginInit();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvOffsets
            // 
            this.dgvOffsets.AllowUserToAddRows = false;
            this.dgvOffsets.AllowUserToDeleteRows = false;
            this.dgvOffsets.AllowUserToResizeRows = false;
            this.dgvOffsets.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvOffsets.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvOffsets.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmOffsetType,
            this.colmOffset});
            this.dgvOffsets.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvOffsets.Location = new System.Drawing.Point(0, 24);
            this.dgvOffsets.MultiSelect = false;
            this.dgvOffsets.Name = "dgvOffsets";
            this.dgvOffsets.RowHeadersVisible = false;
            this.dgvOffsets.Size = new System.Drawing.Size(357, 254);
            this.dgvOffsets.TabIndex = 0;
            this.dgvOffsets.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvOffsets_CellValueChanged);
            this.dgvOffsets.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvOffsets_CellFormatting);
            this.dgvOffsets.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvOffsets_CellValidating);
            // 
            // colmOffsetType
            // 
            this.colmOffsetType.HeaderText = "Offset Type";
            this.colmOffsetType.Name = "colmOffsetType";
            this.colmOffsetType.ReadOnly = true;
            // 
            // colmOffset
            // 
            this.colmOffset.HeaderText = "Offset";
            this.colmOffset.Name = "colmOffset";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.lblListingHeader);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(357, 24);
            this.panel1.TabIndex = 1;
            // 
            // lblListingHeader
            // 
            this.lblListingHeader.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblListingHeader.Location = new System.Drawing.Point(0, 0);
            this.lblListingHeader.Name = "lblListingHeader";
            this.lblListingHeader.Size = new System.Drawing.Size(357, 24);
            this.lblListingHeader.TabIndex = 0;
            this.lblListingHeader.Text = "New Offset Group";
            this.lblListingHeader.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // DrawingOffsetListingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvOffsets);
            this.Controls.Add(this.panel1);
            this.Name = "DrawingOffsetListingControl";
            this.Size = new System.Drawing.Size(357, 278);
            ((System.ComponentModel.ISupportInitialize)(this.dgvOffsets)).EndInit();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView dgvOffsets;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmOffsetType;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmOffset;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label lblListingHeader;
    }
}
