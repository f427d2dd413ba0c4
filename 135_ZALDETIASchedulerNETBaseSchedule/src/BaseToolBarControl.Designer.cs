namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	partial class BaseToolBarControl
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
			this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
			this.btnRelease = new System.Windows.Forms.ToolStripButton();
			this.btnComplete = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonRefresh = new System.Windows.Forms.ToolStripButton();
			this.btnUp = new System.Windows.Forms.ToolStripButton();
			this.btnDown = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonReports = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonXml = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonModel = new System.Windows.Forms.ToolStripButton();
			this.ToolStripButtonBarcoding = new System.Windows.Forms.ToolStripButton();
			this.tsbtnMachines = new System.Windows.Forms.ToolStripButton();
			this.ToolStrip1.SuspendLayout();
			this.SuspendLayout();
			// 
			// ToolStrip1
			// 
			this.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
			this.btnRelease,
			this.btnComplete,
			this.ToolStripButtonRefresh,
			this.btnUp,
			this.btnDown,
			this.ToolStripButtonReports,
			this.ToolStripButtonXml,
			this.ToolStripButtonModel,
			this.ToolStripButtonBarcoding,
			this.tsbtnMachines});
			this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
			this.ToolStrip1.Name = "ToolStrip1";
			this.ToolStrip1.Size = new System.Drawing.Size(548, 27);
			this.ToolStrip1.TabIndex = 16;
			// 
			// btnRelease
			// 
			this.btnRelease.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPMachines;
			this.btnRelease.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnRelease.Name = "btnRelease";
			this.btnRelease.Size = new System.Drawing.Size(66, 24);
			this.btnRelease.Text = "Release";
			this.btnRelease.Visible = false;
			this.btnRelease.Click += new System.EventHandler(this.btnRelease_Click);
			// 
			// btnComplete
			// 
			this.btnComplete.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPPurchasing;
			this.btnComplete.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnComplete.Name = "btnComplete";
			this.btnComplete.Size = new System.Drawing.Size(79, 24);
			this.btnComplete.Text = "Complete";
			this.btnComplete.Visible = false;
			this.btnComplete.Click += new System.EventHandler(this.btnComplete_Click);
			// 
			// ToolStripButtonRefresh
			// 
			this.ToolStripButtonRefresh.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPRefresh;
			this.ToolStripButtonRefresh.Name = "ToolStripButtonRefresh";
			this.ToolStripButtonRefresh.Size = new System.Drawing.Size(66, 24);
			this.ToolStripButtonRefresh.Text = "Refresh";
			this.ToolStripButtonRefresh.ToolTipText = "Refresh Current View";
			this.ToolStripButtonRefresh.Click += new System.EventHandler(this.ToolStripButtonRefresh_Click);
			// 
			// btnUp
			// 
			this.btnUp.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPArrowUp;
			this.btnUp.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnUp.Name = "btnUp";
			this.btnUp.Size = new System.Drawing.Size(75, 24);
			this.btnUp.Text = "Move Up";
			this.btnUp.ToolTipText = "Move the selected row up one row";
			this.btnUp.Visible = false;
			this.btnUp.Click += new System.EventHandler(this.btnUp_Click);
			// 
			// btnDown
			// 
			this.btnDown.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPArrowDown;
			this.btnDown.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.btnDown.Name = "btnDown";
			this.btnDown.Size = new System.Drawing.Size(91, 24);
			this.btnDown.Text = "Move Down";
			this.btnDown.ToolTipText = "Move the selected row down one row";
			this.btnDown.Visible = false;
			this.btnDown.Click += new System.EventHandler(this.btnDown_Click);
			// 
			// ToolStripButtonReports
			// 
			this.ToolStripButtonReports.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPPaperwork;
			this.ToolStripButtonReports.Name = "ToolStripButtonReports";
			this.ToolStripButtonReports.Size = new System.Drawing.Size(83, 24);
			this.ToolStripButtonReports.Text = "Paperwork";
			this.ToolStripButtonReports.ToolTipText = "Generate shop paperwork";
			this.ToolStripButtonReports.Click += new System.EventHandler(this.ToolStripButtonReports_Click);
			// 
			// ToolStripButtonXml
			// 
			this.ToolStripButtonXml.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPExportData;
			this.ToolStripButtonXml.Name = "ToolStripButtonXml";
			this.ToolStripButtonXml.Size = new System.Drawing.Size(63, 24);
			this.ToolStripButtonXml.Text = "  XML  ";
			this.ToolStripButtonXml.ToolTipText = "Generate XML data source";
			this.ToolStripButtonXml.Click += new System.EventHandler(this.ToolStripButtonXml_Click);
			// 
			// ToolStripButtonModel
			// 
			this.ToolStripButtonModel.Name = "ToolStripButtonModel";
			this.ToolStripButtonModel.Size = new System.Drawing.Size(45, 19);
			this.ToolStripButtonModel.Text = "Model";
			this.ToolStripButtonModel.Visible = false;
			this.ToolStripButtonModel.Click += new System.EventHandler(this.ToolStripButtonModel_Click);
			// 
			// ToolStripButtonBarcoding
			// 
			this.ToolStripButtonBarcoding.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPScanner;
			this.ToolStripButtonBarcoding.Name = "ToolStripButtonBarcoding";
			this.ToolStripButtonBarcoding.Size = new System.Drawing.Size(81, 20);
			this.ToolStripButtonBarcoding.Text = "Barcoding";
			this.ToolStripButtonBarcoding.Visible = false;
			this.ToolStripButtonBarcoding.Click += new System.EventHandler(this.ToolStripButtonBarcoding_Click);
			// 
			// tsbtnMachines
			// 
			this.tsbtnMachines.Image = global::ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.Properties.Resources.XPMachines;
			this.tsbtnMachines.ImageTransparentColor = System.Drawing.Color.Magenta;
			this.tsbtnMachines.Name = "tsbtnMachines";
			this.tsbtnMachines.Size = new System.Drawing.Size(78, 20);
			this.tsbtnMachines.Text = "Machines";
			this.tsbtnMachines.ToolTipText = "Run machine integrations";
			this.tsbtnMachines.Visible = false;
			this.tsbtnMachines.Click += new System.EventHandler(this.tsbtnMachines_Click);
			// 
			// BaseToolBarControl
			// 
			this.Controls.Add(this.ToolStrip1);
			this.Name = "BaseToolBarControl";
			this.Size = new System.Drawing.Size(548, 27);
			this.ToolStrip1.ResumeLayout(false);
			this.ToolStrip1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		#endregion

		private System.Windows.Forms.ToolStrip ToolStrip1;
		private System.Windows.Forms.ToolStripButton ToolStripButtonXml;
		private System.Windows.Forms.ToolStripButton ToolStripButtonReports;
		private System.Windows.Forms.ToolStripButton ToolStripButtonModel;
		private System.Windows.Forms.ToolStripButton ToolStripButtonRefresh;
		private System.Windows.Forms.ToolStripButton ToolStripButtonBarcoding;
		private System.Windows.Forms.ToolStripButton btnRelease;
		private System.Windows.Forms.ToolStripButton btnComplete;
		private System.Windows.Forms.ToolStripButton btnUp;
		private System.Windows.Forms.ToolStripButton btnDown;
		private System.Windows.Forms.ToolStripButton tsbtnMachines;
	}
}
