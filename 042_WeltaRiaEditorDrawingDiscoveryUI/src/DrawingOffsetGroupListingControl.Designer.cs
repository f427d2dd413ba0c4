namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingOffsetGroupListingControl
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
            this.lbxDrawingOffsetGroups = new System.Windows.Forms.ListBox();
            this.pnlAddRemove = new System.Windows.Forms.Panel();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnRemove = new System.Windows.Forms.Button();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.pnlDrawingOffsetGroupListing = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.pnlDrawingOffsetGroup = new System.Windows.Forms.Panel();
            this.ctlDrawingOffsetGroup = new WeltaRiaEditor.DrawingDiscovery.UI.DrawingOffsetGroupControl();
            this.pnlSaveCancel = new System.Windows.Forms.Panel();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlAddRemove.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.pnlDrawingOffsetGroupListing.SuspendLayout();
            this.pnlDrawingOffsetGroup.SuspendLayout();
            this.pnlSaveCancel.SuspendLayout();
            this.SuspendLayout();
            // 
            // lbxDrawingOffsetGroups
            // 
            this.lbxDrawingOffsetGroups.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbxDrawingOffsetGroups.FormattingEnabled = true;
            this.lbxDrawingOffsetGroups.Location = new System.Drawing.Point(0, 13);
            this.lbxDrawingOffsetGroups.Name = "lbxDrawingOffsetGroups";
            this.lbxDrawingOffsetGroups.Size = new System.Drawing.Size(261, 394);
            this.lbxDrawingOffsetGroups.TabIndex = 0;
            this.lbxDrawingOffsetGroups.SelectedIndexChanged += new System.EventHandler(this.lbxDrawingOffsetGroups_SelectedIndexChanged);
            // 
            // pnlAddRemove
            // 
            this.pnlAddRemove.Controls.Add(this.btnAdd);
            this.pnlAddRemove.Controls.Add(this.btnRemove);
            this.pnlAddRemove.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlAddRemove.Location = new System.Drawing.Point(0, 416);
            this.pnlAddRemove.Name = "pnlAddRemove";
            this.pnlAddRemove.Size = new System.Drawing.Size(261, 21);
            this.pnlAddRemove.TabIndex = 1;
            // 
            // btnAdd
            // 
            this.btnAdd.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnAdd.Location = new System.Drawing.Point(111, 0);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 21);
            this.btnAdd.TabIndex = 2;
            this.btnAdd.Text = "Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnRemove
            // 
            this.btnRemove.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnRemove.Location = new System.Drawing.Point(186, 0);
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.Size = new System.Drawing.Size(75, 21);
            this.btnRemove.TabIndex = 0;
            this.btnRemove.Text = "Remove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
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
            this.splitContainer1.Panel1.Controls.Add(this.pnlDrawingOffsetGroupListing);
            this.splitContainer1.Panel1.Padding = new System.Windows.Forms.Padding(5);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.pnlDrawingOffsetGroup);
            this.splitContainer1.Panel2.Padding = new System.Windows.Forms.Padding(5);
            this.splitContainer1.Size = new System.Drawing.Size(882, 451);
            this.splitContainer1.SplitterDistance = 275;
            this.splitContainer1.TabIndex = 2;
            // 
            // pnlDrawingOffsetGroupListing
            // 
            this.pnlDrawingOffsetGroupListing.Controls.Add(this.lbxDrawingOffsetGroups);
            this.pnlDrawingOffsetGroupListing.Controls.Add(this.label1);
            this.pnlDrawingOffsetGroupListing.Controls.Add(this.pnlAddRemove);
            this.pnlDrawingOffsetGroupListing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlDrawingOffsetGroupListing.Location = new System.Drawing.Point(5, 5);
            this.pnlDrawingOffsetGroupListing.Name = "pnlDrawingOffsetGroupListing";
            this.pnlDrawingOffsetGroupListing.Size = new System.Drawing.Size(261, 437);
            this.pnlDrawingOffsetGroupListing.TabIndex = 2;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Top;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(117, 13);
            this.label1.TabIndex = 2;
            this.label1.Text = "Drawing Offset Groups:";
            // 
            // pnlDrawingOffsetGroup
            // 
            this.pnlDrawingOffsetGroup.Controls.Add(this.ctlDrawingOffsetGroup);
            this.pnlDrawingOffsetGroup.Controls.Add(this.pnlSaveCancel);
            this.pnlDrawingOffsetGroup.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlDrawingOffsetGroup.Location = new System.Drawing.Point(5, 5);
            this.pnlDrawingOffsetGroup.Name = "pnlDrawingOffsetGroup";
            this.pnlDrawingOffsetGroup.Size = new System.Drawing.Size(589, 437);
            this.pnlDrawingOffsetGroup.TabIndex = 3;
            // 
            // ctlDrawingOffsetGroup
            // 
            this.ctlDrawingOffsetGroup.DataContext = null;
            this.ctlDrawingOffsetGroup.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlDrawingOffsetGroup.Location = new System.Drawing.Point(0, 0);
            this.ctlDrawingOffsetGroup.Name = "ctlDrawingOffsetGroup";
            this.ctlDrawingOffsetGroup.Size = new System.Drawing.Size(589, 416);
            this.ctlDrawingOffsetGroup.TabIndex = 0;
            // 
            // pnlSaveCancel
            // 
            this.pnlSaveCancel.Controls.Add(this.btnSave);
            this.pnlSaveCancel.Controls.Add(this.btnCancel);
            this.pnlSaveCancel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlSaveCancel.Location = new System.Drawing.Point(0, 416);
            this.pnlSaveCancel.Name = "pnlSaveCancel";
            this.pnlSaveCancel.Size = new System.Drawing.Size(589, 21);
            this.pnlSaveCancel.TabIndex = 2;
            // 
            // btnSave
            // 
            this.btnSave.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnSave.Location = new System.Drawing.Point(439, 0);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 21);
            this.btnSave.TabIndex = 1;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnCancel.Location = new System.Drawing.Point(514, 0);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 21);
            this.btnCancel.TabIndex = 0;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // DrawingOffsetGroupListingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "DrawingOffsetGroupListingControl";
            this.Size = new System.Drawing.Size(882, 451);
            this.Load += new System.EventHandler(this.DrawingOffsetGroupListingControl_Load);
            this.pnlAddRemove.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.pnlDrawingOffsetGroupListing.ResumeLayout(false);
            this.pnlDrawingOffsetGroupListing.PerformLayout();
            this.pnlDrawingOffsetGroup.ResumeLayout(false);
            this.pnlSaveCancel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.ListBox lbxDrawingOffsetGroups;
        private System.Windows.Forms.Panel pnlAddRemove;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private DrawingOffsetGroupControl ctlDrawingOffsetGroup;
        private System.Windows.Forms.Panel pnlSaveCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlDrawingOffsetGroup;
        private System.Windows.Forms.Panel pnlDrawingOffsetGroupListing;
        private System.Windows.Forms.Label label1;
    }
}
