namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	partial class PendingControl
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
            this.baseToolBarControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.BaseToolBarControl();
            this.baseListViewControl1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.BaseListViewControl();
            this.SuspendLayout();
            // 
            // baseToolBarControl1
            // 
            this.baseToolBarControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseToolBarControl1.Location = new System.Drawing.Point(0, 0);
            this.baseToolBarControl1.Name = "baseToolBarControl1";
            this.baseToolBarControl1.Size = new System.Drawing.Size(908, 28);
            this.baseToolBarControl1.TabIndex = 16;
            // 
            // baseListViewControl1
            // 
            this.baseListViewControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.baseListViewControl1.Location = new System.Drawing.Point(0, 28);
            this.baseListViewControl1.Name = "baseListViewControl1";
            this.baseListViewControl1.Size = new System.Drawing.Size(908, 504);
            this.baseListViewControl1.TabIndex = 10;
            this.baseListViewControl1.ViewType = ZALDETIA.View.ViewTypes.eGeneral;
            // 
            // PendingControl
            // 
            this.Controls.Add(this.baseToolBarControl1);
            this.Controls.Add(this.baseListViewControl1);
            this.Name = "PendingControl";
            this.Size = new System.Drawing.Size(910, 531);
            this.ResumeLayout(false);
		}

		#endregion

		private BaseListViewControl baseListViewControl1;
		private BaseToolBarControl baseToolBarControl1;
	}
}
