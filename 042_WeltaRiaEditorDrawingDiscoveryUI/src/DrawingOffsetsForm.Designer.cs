namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    partial class DrawingOffsetsForm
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

        private void InitializeComponent()
        {
            this.pnlInternalGenerateOptions = new System.Windows.Forms.Panel();
            this.btnGenerateOffsetGroups = new System.Windows.Forms.Button();
            this.btnGenerateOffsets = new System.Windows.Forms.Button();
            this.pnlStatus = new System.Windows.Forms.Panel();
            this.pbStatus = new System.Windows.Forms.ProgressBar();
            this.lblStatusMessage = new System.Windows.Forms.Label();
            this.ctlDrawingOffsetGroupListing = new DrawingOffsetGroupListingControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlInternalGenerateOptions.SuspendLayout();
            this.pnlStatus.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlInternalGenerateOptions
            // 
            this.pnlInternalGenerateOptions.Controls.Add(this.btnGenerateOffsetGroups);
            this.pnlInternalGenerateOptions.Controls.Add(this.btnGenerateOffsets);
            this.pnlInternalGenerateOptions.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlInternalGenerateOptions.Location = new System.Drawing.Point(0, 491);
            this.pnlInternalGenerateOptions.Name = "pnlInternalGenerateOptions";
            this.pnlInternalGenerateOptions.Size = new System.Drawing.Size(998, 23);
            this.pnlInternalGenerateOptions.TabIndex = 3;
            // 
            // btnGenerateOffsetGroups
            // 
            this.btnGenerateOffsetGroups.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnGenerateOffsetGroups.Location = new System.Drawing.Point(623, 0);
            this.btnGenerateOffsetGroups.Name = "btnGenerateOffsetGroups";
            this.btnGenerateOffsetGroups.Size = new System.Drawing.Size(221, 23);
            this.btnGenerateOffsetGroups.TabIndex = 1;
            this.btnGenerateOffsetGroups.Text = "Generate Groups From Legacy Offsets";
            this.btnGenerateOffsetGroups.UseVisualStyleBackColor = true;
            this.btnGenerateOffsetGroups.Click += new System.EventHandler(this.btnGenerateOffsetGroups_Click);
            // 
            // btnGenerateOffsets
            // 
            this.btnGenerateOffsets.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnGenerateOffsets.Location = new System.Drawing.Point(844, 0);
            this.btnGenerateOffsets.Name = "btnGenerateOffsets";
            this.btnGenerateOffsets.Size = new System.Drawing.Size(154, 23);
            this.btnGenerateOffsets.TabIndex = 0;
            this.btnGenerateOffsets.Text = "Generate Legacy Offsets";
            this.btnGenerateOffsets.UseVisualStyleBackColor = true;
            this.btnGenerateOffsets.Click += new System.EventHandler(this.btnGenerateOffsets_Click);
            // 
            // pnlStatus
            // 
            this.pnlStatus.Controls.Add(this.pbStatus);
            this.pnlStatus.Controls.Add(this.lblStatusMessage);
            this.pnlStatus.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlStatus.Location = new System.Drawing.Point(0, 537);
            this.pnlStatus.Name = "pnlStatus";
            this.pnlStatus.Size = new System.Drawing.Size(998, 24);
            this.pnlStatus.TabIndex = 4;
            this.pnlStatus.Visible = false;
            // 
            // pbStatus
            // 
            this.pbStatus.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pbStatus.Location = new System.Drawing.Point(67, 0);
            this.pbStatus.Name = "pbStatus";
            this.pbStatus.Size = new System.Drawing.Size(931, 24);
            this.pbStatus.TabIndex = 1;
            // 
            // lblStatusMessage
            // 
            this.lblStatusMessage.AutoSize = true;
            this.lblStatusMessage.Dock = System.Windows.Forms.DockStyle.Left;
            this.lblStatusMessage.Location = new System.Drawing.Point(0, 0);
            this.lblStatusMessage.Name = "lblStatusMessage";
            this.lblStatusMessage.Padding = new System.Windows.Forms.Padding(0, 6, 0, 0);
            this.lblStatusMessage.Size = new System.Drawing.Size(67, 19);
            this.lblStatusMessage.TabIndex = 0;
            this.lblStatusMessage.Text = "No Message";
            this.lblStatusMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // ctlDrawingOffsetGroupListing
            // 
            this.ctlDrawingOffsetGroupListing.AddingGroup = false;
            this.ctlDrawingOffsetGroupListing.DataContext = null;
            this.ctlDrawingOffsetGroupListing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlDrawingOffsetGroupListing.Location = new System.Drawing.Point(0, 0);
            this.ctlDrawingOffsetGroupListing.Name = "ctlDrawingOffsetGroupListing";
            this.ctlDrawingOffsetGroupListing.Size = new System.Drawing.Size(998, 491);
            this.ctlDrawingOffsetGroupListing.TabIndex = 2;
            this.ctlDrawingOffsetGroupListing.SaveGroupRequested += new System.EventHandler(this.ctlDrawingOffsetGroupListing_SaveGroupRequested);
            this.ctlDrawingOffsetGroupListing.RemoveGroupRequested += new System.EventHandler(this.ctlDrawingOffsetGroupListing_RemoveGroupRequested);
            this.ctlDrawingOffsetGroupListing.ListReloadRequested += new System.EventHandler(this.ctlDrawingOffsetGroupListing_ListReloadRequested);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnClose);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 514);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(998, 23);
            this.panel1.TabIndex = 5;
            // 
            // btnClose
            // 
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnClose.Location = new System.Drawing.Point(919, 0);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(79, 23);
            this.btnClose.TabIndex = 0;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // DrawingOffsetsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.ClientSize = new System.Drawing.Size(998, 561);
            this.Controls.Add(this.ctlDrawingOffsetGroupListing);
            this.Controls.Add(this.pnlInternalGenerateOptions);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.pnlStatus);
            this.Name = "DrawingOffsetsForm";
            this.Text = "Drawing Offsets";
            this.Load += new System.EventHandler(this.DrawingOffsetsForm_Load);
            this.Shown += new System.EventHandler(this.DrawingOffsetsForm_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DrawingOffsetsForm_FormClosing);
            this.pnlInternalGenerateOptions.ResumeLayout(false);
            this.pnlStatus.ResumeLayout(false);
            this.pnlStatus.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private DrawingOffsetGroupListingControl ctlDrawingOffsetGroupListing;
        private System.Windows.Forms.Panel pnlInternalGenerateOptions;
        private System.Windows.Forms.Button btnGenerateOffsets;
        private System.Windows.Forms.Button btnGenerateOffsetGroups;
        private System.Windows.Forms.Panel pnlStatus;
        private System.Windows.Forms.ProgressBar pbStatus;
        private System.Windows.Forms.Label lblStatusMessage;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnClose;
    }
}
