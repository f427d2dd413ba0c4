namespace ZALDETIA.AutoloaderLib
{
	partial class ApplicationInstallerDownloadStatus
	{
		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.ProgressBar progressBarDownload;
		private System.Windows.Forms.Panel pnlButtons;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Panel pnlProgress;
		private System.Windows.Forms.Label lblDownloading;
		private System.Windows.Forms.Panel pnlMessage;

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ApplicationInstallerDownloadStatus));
			this.progressBarDownload = new System.Windows.Forms.ProgressBar();
			this.pnlButtons = new System.Windows.Forms.Panel();
			this.btnCancel = new System.Windows.Forms.Button();
			this.pnlProgress = new System.Windows.Forms.Panel();
			this.lblDownloading = new System.Windows.Forms.Label();
			this.pnlMessage = new System.Windows.Forms.Panel();
			this.pnlButtons.SuspendLayout();
			this.pnlProgress.SuspendLayout();
			this.pnlMessage.SuspendLayout();
			this.SuspendLayout();
			// 
			// progressBarDownload
			// 
			resources.ApplyResources(this.progressBarDownload, "progressBarDownload");
			this.progressBarDownload.Name = "progressBarDownload";
			// 
			// pnlButtons
			// 
			this.pnlButtons.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.pnlButtons, "pnlButtons");
			this.pnlButtons.Name = "pnlButtons";
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// pnlProgress
			// 
			this.pnlProgress.Controls.Add(this.progressBarDownload);
			resources.ApplyResources(this.pnlProgress, "pnlProgress");
			this.pnlProgress.Name = "pnlProgress";
			// 
			// lblDownloading
			// 
			resources.ApplyResources(this.lblDownloading, "lblDownloading");
			this.lblDownloading.Name = "lblDownloading";
			// 
			// pnlMessage
			// 
			this.pnlMessage.Controls.Add(this.lblDownloading);
			resources.ApplyResources(this.pnlMessage, "pnlMessage");
			this.pnlMessage.Name = "pnlMessage";
			// 
			// ApplicationInstallerDownloadStatus
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.pnlButtons);
			this.Controls.Add(this.pnlProgress);
			this.Controls.Add(this.pnlMessage);
			this.MaximizeBox = false;
			this.Name = "ApplicationInstallerDownloadStatus";
			this.Load += new System.EventHandler(this.DotNetUpdateStatus_Load);
			this.pnlButtons.ResumeLayout(false);
			this.pnlButtons.PerformLayout();
			this.pnlProgress.ResumeLayout(false);
			this.pnlMessage.ResumeLayout(false);
			this.pnlMessage.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
