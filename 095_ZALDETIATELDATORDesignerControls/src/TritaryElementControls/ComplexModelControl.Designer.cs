namespace ZALDETIA.TELDATORDesigner.Controls.TritaryElementControls
{
    partial class ComplexModelControl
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

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ComplexModelControl));
            this.scMain = new System.Windows.Forms.SplitContainer();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tbxID = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.scDetails = new System.Windows.Forms.SplitContainer();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.oComplexModelDetailList = new ComplexModelChildModelDetailItemListControl();
            this.tsModelDetailCommands = new System.Windows.Forms.ToolStrip();
            this.btnAddModel = new System.Windows.Forms.ToolStripButton();
            this.btnEditModel = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveModel = new System.Windows.Forms.ToolStripButton();
            this.label5 = new System.Windows.Forms.Label();
            this.oModelToModelList = new ModelToModelItemListControl();
            this.tsModelConnectionDetailCommands = new System.Windows.Forms.ToolStrip();
            this.btnAddModelConnection = new System.Windows.Forms.ToolStripButton();
            this.btnEditModelConnection = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveModelConnection = new System.Windows.Forms.ToolStripButton();
            this.oComponentRenderer = new ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.ComponentRenderControl();
            this.label6 = new System.Windows.Forms.Label();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            this.panel1.SuspendLayout();
            this.scDetails.Panel1.SuspendLayout();
            this.scDetails.Panel2.SuspendLayout();
            this.scDetails.SuspendLayout();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            this.tsModelDetailCommands.SuspendLayout();
            this.tsModelConnectionDetailCommands.SuspendLayout();
            this.SuspendLayout();
            // 
            // scMain
            // 
            this.scMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.scMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scMain.Location = new System.Drawing.Point(0, 0);
            this.scMain.Name = "scMain";
            this.scMain.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.panel1);
            // 
            // scMain.Panel2
            // 
            this.scMain.Panel2.Controls.Add(this.scDetails);
            this.scMain.Size = new System.Drawing.Size(620, 533);
            this.scMain.SplitterDistance = 25;
            this.scMain.TabIndex = 0;
            // 
            // panel1
            // 
            this.panel1.AutoSize = true;
            this.panel1.Controls.Add(this.tbxID);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(616, 20);
            this.panel1.TabIndex = 0;
            // 
            // tbxID
            // 
            this.tbxID.Dock = System.Windows.Forms.DockStyle.Top;
            this.tbxID.Location = new System.Drawing.Point(38, 0);
            this.tbxID.Name = "tbxID";
            this.tbxID.Size = new System.Drawing.Size(578, 20);
            this.tbxID.TabIndex = 1;
            this.tbxID.Validated += new System.EventHandler(this.tbxID_Validated);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Dock = System.Windows.Forms.DockStyle.Left;
            this.label1.Location = new System.Drawing.Point(0, 0);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 4, 0, 0);
            this.label1.Size = new System.Drawing.Size(38, 17);
            this.label1.TabIndex = 0;
            this.label1.Text = "Name:";
            // 
            // scDetails
            // 
            this.scDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.scDetails.Dock = System.Windows.Forms.DockStyle.Fill;
            this.scDetails.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.scDetails.Location = new System.Drawing.Point(0, 0);
            this.scDetails.Name = "scDetails";
            // 
            // scDetails.Panel1
            // 
            this.scDetails.Panel1.Controls.Add(this.splitContainer3);
            // 
            // scDetails.Panel2
            // 
            this.scDetails.Panel2.Controls.Add(this.oComponentRenderer);
            this.scDetails.Panel2.Controls.Add(this.label6);
            this.scDetails.Size = new System.Drawing.Size(620, 504);
            this.scDetails.SplitterDistance = 196;
            this.scDetails.TabIndex = 0;
            // 
            // splitContainer3
            // 
            this.splitContainer3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.splitContainer3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer3.Location = new System.Drawing.Point(0, 0);
            this.splitContainer3.Name = "splitContainer3";
            this.splitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer3.Panel1
            // 
            this.splitContainer3.Panel1.Controls.Add(this.oComplexModelDetailList);
            this.splitContainer3.Panel1.Controls.Add(this.tsModelDetailCommands);
            this.splitContainer3.Panel1.Controls.Add(this.label5);
            // 
            // splitContainer3.Panel2
            // 
            this.splitContainer3.Panel2.Controls.Add(this.oModelToModelList);
            this.splitContainer3.Panel2.Controls.Add(this.tsModelConnectionDetailCommands);
            this.splitContainer3.Panel2Collapsed = true;
            this.splitContainer3.Size = new System.Drawing.Size(196, 504);
            this.splitContainer3.SplitterDistance = 252;
            this.splitContainer3.TabIndex = 4;
            // 
            // oComplexModelDetailList
            // 
            this.oComplexModelDetailList.AllowMultiSelect = false;
            this.oComplexModelDetailList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oComplexModelDetailList.Location = new System.Drawing.Point(0, 40);
            this.oComplexModelDetailList.Name = "oComplexModelDetailList";
            this.oComplexModelDetailList.Size = new System.Drawing.Size(192, 460);
            this.oComplexModelDetailList.TabIndex = 4;
            this.oComplexModelDetailList.SelectionChanged += new System.EventHandler(this.oComplexModelDetailList_SelectionChanged);
            this.oComplexModelDetailList.DetailVisibleStateChanged += new System.EventHandler(this.oComplexModelDetailList_DetailVisibleStateChanged);
            // 
            // tsModelDetailCommands
            // 
            this.tsModelDetailCommands.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsModelDetailCommands.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddModel,
            this.btnEditModel,
            this.btnRemoveModel});
            this.tsModelDetailCommands.Location = new System.Drawing.Point(0, 15);
            this.tsModelDetailCommands.Name = "tsModelDetailCommands";
            this.tsModelDetailCommands.Size = new System.Drawing.Size(192, 25);
            this.tsModelDetailCommands.TabIndex = 3;
            this.tsModelDetailCommands.Text = "toolStrip3";
            // 
            // btnAddModel
            // 
            this.btnAddModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPNew;
            this.btnAddModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddModel.Name = "btnAddModel";
            this.btnAddModel.Size = new System.Drawing.Size(49, 22);
            this.btnAddModel.Text = "Add";
            this.btnAddModel.Click += new System.EventHandler(this.btnAddModel_Click);
            // 
            // btnEditModel
            // 
            this.btnEditModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPEdit;
            this.btnEditModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditModel.Name = "btnEditModel";
            this.btnEditModel.Size = new System.Drawing.Size(47, 22);
            this.btnEditModel.Text = "Edit";
            this.btnEditModel.Click += new System.EventHandler(this.btnEditModel_Click);
            // 
            // btnRemoveModel
            // 
            this.btnRemoveModel.Image = global::TELDATORDesigner.Controls.Properties.Resources.XPDelete;
            this.btnRemoveModel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveModel.Name = "btnRemoveModel";
            this.btnRemoveModel.Size = new System.Drawing.Size(70, 22);
            this.btnRemoveModel.Text = "Remove";
            this.btnRemoveModel.Click += new System.EventHandler(this.btnRemoveModel_Click);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Dock = System.Windows.Forms.DockStyle.Top;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(0, 0);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(103, 15);
            this.label5.TabIndex = 6;
            this.label5.Text = "Simple Models";
            // 
            // oModelToModelList
            // 
            this.oModelToModelList.AllowMultiSelect = false;
            this.oModelToModelList.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oModelToModelList.Location = new System.Drawing.Point(0, 25);
            this.oModelToModelList.Name = "oModelToModelList";
            this.oModelToModelList.Size = new System.Drawing.Size(146, 17);
            this.oModelToModelList.TabIndex = 5;
            // 
            // tsModelConnectionDetailCommands
            // 
            this.tsModelConnectionDetailCommands.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsModelConnectionDetailCommands.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddModelConnection,
            this.btnEditModelConnection,
            this.btnRemoveModelConnection});
            this.tsModelConnectionDetailCommands.Location = new System.Drawing.Point(0, 0);
            this.tsModelConnectionDetailCommands.Name = "tsModelConnectionDetailCommands";
            this.tsModelConnectionDetailCommands.Size = new System.Drawing.Size(146, 25);
            this.tsModelConnectionDetailCommands.TabIndex = 4;
            this.tsModelConnectionDetailCommands.Text = "toolStrip1";
            // 
            // btnAddModelConnection
            // 
            this.btnAddModelConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnAddModelConnection.Image = ((System.Drawing.Image)(resources.GetObject("btnAddModelConnection.Image")));
            this.btnAddModelConnection.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddModelConnection.Name = "btnAddModelConnection";
            this.btnAddModelConnection.Size = new System.Drawing.Size(33, 22);
            this.btnAddModelConnection.Text = "Add";
            this.btnAddModelConnection.Click += new System.EventHandler(this.btnAddModelConnection_Click);
            // 
            // btnEditModelConnection
            // 
            this.btnEditModelConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnEditModelConnection.Image = ((System.Drawing.Image)(resources.GetObject("btnEditModelConnection.Image")));
            this.btnEditModelConnection.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnEditModelConnection.Name = "btnEditModelConnection";
            this.btnEditModelConnection.Size = new System.Drawing.Size(31, 22);
            this.btnEditModelConnection.Text = "Edit";
            this.btnEditModelConnection.Click += new System.EventHandler(this.btnEditModelConnection_Click);
            // 
            // btnRemoveModelConnection
            // 
            this.btnRemoveModelConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnRemoveModelConnection.Image = ((System.Drawing.Image)(resources.GetObject("btnRemoveModelConnection.Image")));
            this.btnRemoveModelConnection.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnRemoveModelConnection.Name = "btnRemoveModelConnection";
            this.btnRemoveModelConnection.Size = new System.Drawing.Size(54, 22);
            this.btnRemoveModelConnection.Text = "Remove";
            this.btnRemoveModelConnection.Click += new System.EventHandler(this.btnRemoveModelConnection_Click);
            // 
            // oComponentRenderer
            // 
            this.oComponentRenderer.AutoFocus = true;
            this.oComponentRenderer.AutoFocusMargin = 2F;
            this.oComponentRenderer.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(64)))));
            this.oComponentRenderer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.oComponentRenderer.LastClickedPoint = ((System.Drawing.PointF)(resources.GetObject("oComponentRenderer.LastClickedPoint")));
            this.oComponentRenderer.Location = new System.Drawing.Point(0, 15);
            this.oComponentRenderer.Name = "oComponentRenderer";
            this.oComponentRenderer.RedrawInterval = 50;
            this.oComponentRenderer.ShowGuide = false;
            this.oComponentRenderer.Size = new System.Drawing.Size(416, 485);
            this.oComponentRenderer.TabIndex = 0;
            this.oComponentRenderer.ZoomFactor = 1F;
            this.oComponentRenderer.SelectionChanged += new ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.ComponentRenderControl.SelectionChangedHandler(this.oComponentRenderer_SelectionChanged);
            this.oComponentRenderer.PointMoved += new System.EventHandler<ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.PointMovedEventArgs>(this.oComponentRenderer_PointMoved);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Dock = System.Windows.Forms.DockStyle.Top;
            this.label6.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(0, 0);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(87, 15);
            this.label6.TabIndex = 6;
            this.label6.Text = "Components";
            // 
            // ComplexModelControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scMain);
            this.Name = "ComplexModelControl";
            this.Size = new System.Drawing.Size(620, 533);
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel1.PerformLayout();
            this.scMain.Panel2.ResumeLayout(false);
            this.scMain.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.scDetails.Panel1.ResumeLayout(false);
            this.scDetails.Panel2.ResumeLayout(false);
            this.scDetails.Panel2.PerformLayout();
            this.scDetails.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel1.PerformLayout();
            this.splitContainer3.Panel2.ResumeLayout(false);
            this.splitContainer3.Panel2.PerformLayout();
            this.splitContainer3.ResumeLayout(false);
            this.tsModelDetailCommands.ResumeLayout(false);
            this.tsModelDetailCommands.PerformLayout();
            this.tsModelConnectionDetailCommands.ResumeLayout(false);
            this.tsModelConnectionDetailCommands.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer scMain;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox tbxID;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.SplitContainer scDetails;
        private System.Windows.Forms.ToolStrip tsModelDetailCommands;
        private System.Windows.Forms.ToolStripButton btnAddModel;
        private System.Windows.Forms.ToolStripButton btnEditModel;
        private System.Windows.Forms.ToolStripButton btnRemoveModel;
        private System.Windows.Forms.SplitContainer splitContainer3;
        private System.Windows.Forms.ToolStrip tsModelConnectionDetailCommands;
        private System.Windows.Forms.ToolStripButton btnAddModelConnection;
        private System.Windows.Forms.ToolStripButton btnEditModelConnection;
        private System.Windows.Forms.ToolStripButton btnRemoveModelConnection;
        private ModelToModelItemListControl oModelToModelList;
        private ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl.ComponentRenderControl oComponentRenderer;
        private ComplexModelChildModelDetailItemListControl oComplexModelDetailList;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
    }
}
