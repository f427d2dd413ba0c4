namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingParametricsBrowserControl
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
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.dgvParametrics = new System.Windows.Forms.DataGridView();
            this.colmParametricName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colmImage = new System.Windows.Forms.DataGridViewImageColumn();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlInternalEditOptions = new System.Windows.Forms.Panel();
            this.btnEditParameterAssignments = new System.Windows.Forms.Button();
            this.ctlParametric = new WeltaRiaEditor.DrawingDiscovery.UI.DrawingParametricControl();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvParametrics)).BeginInit();
            this.pnlInternalEditOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Location = new System.Drawing.Point(0, 0);
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dgvParametrics);
            this.splitContainer1.Panel1.Controls.Add(this.label1);
            this.splitContainer1.Panel1.Controls.Add(this.pnlInternalEditOptions);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.ctlParametric);
            this.splitContainer1.Size = new System.Drawing.Size(892, 575);
            this.splitContainer1.SplitterDistance = 297;
            this.splitContainer1.TabIndex = 0;
            // 
            // dgvParametrics
            // 
            this.dgvParametrics.AllowUserToAddRows = false;
            this.dgvParametrics.AllowUserToDeleteRows = false;
            this.dgvParametrics.AllowUserToResizeRows = false;
            this.dgvParametrics.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvParametrics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvParametrics.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colmParametricName,
            this.colmImage});
            this.dgvParametrics.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvParametrics.Location = new System.Drawing.Point(0, 13);
            this.dgvParametrics.MultiSelect = false;
            this.dgvParametrics.Name = "dgvParametrics";
            this.dgvParametrics.ReadOnly = true;
            this.dgvParametrics.RowHeadersVisible = false;
            this.dgvParametrics.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvParametrics.Size = new System.Drawing.Size(293, 534);
            this.dgvParametrics.TabIndex = 0;
            this.dgvParametrics.CurrentCellChanged += new System.EventHandler(this.dgvParametrics_CurrentCellChanged);
            // 
            // colmParametricName
            // 
            this.colmParametricName.DataPropertyName = "Name";
            this.colmParametricName.HeaderText = "Name";
            this.colmParametricName.Name = "colmParametricName";
            this.colmParametricName.ReadOnly = true;
            // 
            // colmImage
            // 
            this.colmImage.DataPropertyName = "Illustration";
            this.colmImage.HeaderText = "Preview Image";
            this.colmImage.Image = global::WeltaRiaEditor.DrawingDiscovery.UI.Properties.Resources.PhotoNotAvailable;
            this.colmImage.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom;
            this.colmImage.Name = "colmImage";
            this.colmImage.ReadOnly = true;
            this.colmImage.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colmImage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Top;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(108, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Available Parametrics";
            // 
            // pnlInternalEditOptions
            // 
            this.pnlInternalEditOptions.Controls.Add(this.btnEditParameterAssignments);
            this.pnlInternalEditOptions.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlInternalEditOptions.Location = new System.Drawing.Point(0, 547);
            this.pnlInternalEditOptions.Name = "pnlInternalEditOptions";
            this.pnlInternalEditOptions.Size = new System.Drawing.Size(293, 24);
            this.pnlInternalEditOptions.TabIndex = 1;
            // 
            // btnEditParameterAssignments
            // 
            this.btnEditParameterAssignments.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnEditParameterAssignments.Location = new System.Drawing.Point(133, 0);
            this.btnEditParameterAssignments.Name = "btnEditParameterAssignments";
            this.btnEditParameterAssignments.Size = new System.Drawing.Size(160, 24);
            this.btnEditParameterAssignments.TabIndex = 0;
            this.btnEditParameterAssignments.Text = "Edit Parameter Assignments";
            this.btnEditParameterAssignments.UseVisualStyleBackColor = true;
            this.btnEditParameterAssignments.Click += new System.EventHandler(this.btnEditParameterAssignments_Click);
            // 
            // ctlParametric
            // 
            this.ctlParametric.DataContext = null;
            this.ctlParametric.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlParametric.Location = new System.Drawing.Point(0, 0);
            this.ctlParametric.Name = "ctlParametric";
            this.ctlParametric.Size = new System.Drawing.Size(587, 571);
            this.ctlParametric.TabIndex = 0;
            // 
            // DrawingParametricsBrowserControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "DrawingParametricsBrowserControl";
            this.Size = new System.Drawing.Size(892, 575);
            this.Load += new System.EventHandler(this.DrawingParametricsBrowserControl_Load);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvParametrics)).EndInit();
            this.pnlInternalEditOptions.ResumeLayout(false);
            this.ResumeLayout(false);

        }


        #endregion

        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.DataGridView dgvParametrics;
        private DrawingParametricControl ctlParametric;
        private System.Windows.Forms.Panel pnlInternalEditOptions;
        private System.Windows.Forms.Button btnEditParameterAssignments;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DataGridViewTextBoxColumn colmParametricName;
        private System.Windows.Forms.DataGridViewImageColumn colmImage;
    }
}
