namespace ZALDETIA.AutoloaderLib
{
    partial class AutoloaderStatus
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        private System.Windows.Forms.Label lblTotalFile;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.GroupBox gbxDetails;
		private System.Windows.Forms.Label lblSingleFile;
		private System.Windows.Forms.Panel pnlPardigmPlus;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		/// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
		protected override void Dispose(bool disposing)
		{
			if( disposing && (components != null) )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AutoloaderStatus));
            this.pbrSingleFile = new System.Windows.Forms.ProgressBar();
            this.lblTotalFile = new System.Windows.Forms.Label();
            this.pbrTotalFile = new System.Windows.Forms.ProgressBar();
            this.pnlPardigmPlus = new System.Windows.Forms.Panel();
            this.picParadigmPlus = new System.Windows.Forms.PictureBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.gbxDetails = new System.Windows.Forms.GroupBox();
            this.lblFileName = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblFileType = new System.Windows.Forms.Label();
            this.lblFileNameHdr = new System.Windows.Forms.Label();
            this.lblStatusHdr = new System.Windows.Forms.Label();
            this.lblFileTypeHdr = new System.Windows.Forms.Label();
            this.picFENMEROIcon = new System.Windows.Forms.PictureBox();
            this.pnlProgress = new System.Windows.Forms.Panel();
            this.pictureBox3 = new System.Windows.Forms.PictureBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.lblProgressHdr = new System.Windows.Forms.Label();
            this.lblProgress = new System.Windows.Forms.Label();
            this.lblSingleFile = new System.Windows.Forms.Label();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.lblPct = new System.Windows.Forms.Label();
            this.lblEstTimeLeft = new System.Windows.Forms.Label();
            this.lblPctCompleted = new System.Windows.Forms.Label();
            this.lblTimeLeft = new System.Windows.Forms.Label();
            this.lblTransferRate = new System.Windows.Forms.Label();
            this.pnlBaseCamp = new System.Windows.Forms.Panel();
            this.pictureBox2 = new System.Windows.Forms.PictureBox();
            this.lblBCSubtext = new System.Windows.Forms.LinkLabel();
            this.lblBCHeader = new System.Windows.Forms.Label();
            this.pnlPardigmPlus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picParadigmPlus)).BeginInit();
            this.gbxDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picFENMEROIcon)).BeginInit();
            this.pnlProgress.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.pnlBaseCamp.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.SuspendLayout();
            // 
            // pbrSingleFile
            // 
            resources.ApplyResources(this.pbrSingleFile, "pbrSingleFile");
            this.pbrSingleFile.Name = "pbrSingleFile";
            // 
            // lblTotalFile
            // 
            resources.ApplyResources(this.lblTotalFile, "lblTotalFile");
            this.lblTotalFile.Name = "lblTotalFile";
            // 
            // pbrTotalFile
            // 
            resources.ApplyResources(this.pbrTotalFile, "pbrTotalFile");
            this.pbrTotalFile.Name = "pbrTotalFile";
            // 
            // pnlPardigmPlus
            // 
            this.pnlPardigmPlus.BackColor = System.Drawing.SystemColors.HighlightText;
            this.pnlPardigmPlus.Controls.Add(this.picParadigmPlus);
            resources.ApplyResources(this.pnlPardigmPlus, "pnlPardigmPlus");
            this.pnlPardigmPlus.Name = "pnlPardigmPlus";
            // 
            // picParadigmPlus
            // 
            resources.ApplyResources(this.picParadigmPlus, "picParadigmPlus");
            this.picParadigmPlus.Name = "picParadigmPlus";
            this.picParadigmPlus.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // gbxDetails
            // 
            this.gbxDetails.Controls.Add(this.lblFileName);
            this.gbxDetails.Controls.Add(this.lblStatus);
            this.gbxDetails.Controls.Add(this.lblFileType);
            this.gbxDetails.Controls.Add(this.lblFileNameHdr);
            this.gbxDetails.Controls.Add(this.lblStatusHdr);
            this.gbxDetails.Controls.Add(this.lblFileTypeHdr);
            this.gbxDetails.Controls.Add(this.pbrSingleFile);
            resources.ApplyResources(this.gbxDetails, "gbxDetails");
            this.gbxDetails.Name = "gbxDetails";
            this.gbxDetails.TabStop = false;
            // 
            // lblFileName
            // 
            resources.ApplyResources(this.lblFileName, "lblFileName");
            this.lblFileName.Name = "lblFileName";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // lblFileType
            // 
            resources.ApplyResources(this.lblFileType, "lblFileType");
            this.lblFileType.Name = "lblFileType";
            // 
            // lblFileNameHdr
            // 
            resources.ApplyResources(this.lblFileNameHdr, "lblFileNameHdr");
            this.lblFileNameHdr.Name = "lblFileNameHdr";
            // 
            // lblStatusHdr
            // 
            resources.ApplyResources(this.lblStatusHdr, "lblStatusHdr");
            this.lblStatusHdr.Name = "lblStatusHdr";
            // 
            // lblFileTypeHdr
            // 
            resources.ApplyResources(this.lblFileTypeHdr, "lblFileTypeHdr");
            this.lblFileTypeHdr.Name = "lblFileTypeHdr";
            // 
            // picFENMEROIcon
            // 
            this.picFENMEROIcon.BackColor = System.Drawing.Color.White;
            this.picFENMEROIcon.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.picFENMEROIcon, "picFENMEROIcon");
            this.picFENMEROIcon.Name = "picFENMEROIcon";
            this.picFENMEROIcon.TabStop = false;
            this.picFENMEROIcon.Click += new System.EventHandler(this.pnlBaseCamp_Click);
            // 
            // pnlProgress
            // 
            resources.ApplyResources(this.pnlProgress, "pnlProgress");
            this.pnlProgress.BackColor = System.Drawing.Color.White;
            this.pnlProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlProgress.Controls.Add(this.pictureBox3);
            this.pnlProgress.Controls.Add(this.pictureBox1);
            this.pnlProgress.Controls.Add(this.lblProgressHdr);
            this.pnlProgress.Controls.Add(this.lblProgress);
            this.pnlProgress.Name = "pnlProgress";
            // 
            // pictureBox3
            // 
            this.pictureBox3.BackColor = System.Drawing.Color.White;
            this.pictureBox3.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.pictureBox3, "pictureBox3");
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.TabStop = false;
            this.pictureBox3.Click += new System.EventHandler(this.Logo_Click);
            // 
            // pictureBox1
            // 
            this.pictureBox1.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            this.pictureBox1.Click += new System.EventHandler(this.Logo_Click);
            // 
            // lblProgressHdr
            // 
            resources.ApplyResources(this.lblProgressHdr, "lblProgressHdr");
            this.lblProgressHdr.Name = "lblProgressHdr";
            // 
            // lblProgress
            // 
            resources.ApplyResources(this.lblProgress, "lblProgress");
            this.lblProgress.Name = "lblProgress";
            // 
            // lblSingleFile
            // 
            resources.ApplyResources(this.lblSingleFile, "lblSingleFile");
            this.lblSingleFile.Name = "lblSingleFile";
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            // 
            // lblPct
            // 
            resources.ApplyResources(this.lblPct, "lblPct");
            this.lblPct.Name = "lblPct";
            // 
            // lblEstTimeLeft
            // 
            resources.ApplyResources(this.lblEstTimeLeft, "lblEstTimeLeft");
            this.lblEstTimeLeft.Name = "lblEstTimeLeft";
            // 
            // lblPctCompleted
            // 
            resources.ApplyResources(this.lblPctCompleted, "lblPctCompleted");
            this.lblPctCompleted.Name = "lblPctCompleted";
            // 
            // lblTimeLeft
            // 
            resources.ApplyResources(this.lblTimeLeft, "lblTimeLeft");
            this.lblTimeLeft.Name = "lblTimeLeft";
            // 
            // lblTransferRate
            // 
            resources.ApplyResources(this.lblTransferRate, "lblTransferRate");
            this.lblTransferRate.Name = "lblTransferRate";
            // 
            // pnlBaseCamp
            // 
            resources.ApplyResources(this.pnlBaseCamp, "pnlBaseCamp");
            this.pnlBaseCamp.BackColor = System.Drawing.Color.White;
            this.pnlBaseCamp.Controls.Add(this.pictureBox2);
            this.pnlBaseCamp.Controls.Add(this.picFENMEROIcon);
            this.pnlBaseCamp.Controls.Add(this.lblBCSubtext);
            this.pnlBaseCamp.Controls.Add(this.lblBCHeader);
            this.pnlBaseCamp.Name = "pnlBaseCamp";
            // 
            // pictureBox2
            // 
            this.pictureBox2.Cursor = System.Windows.Forms.Cursors.Hand;
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            this.pictureBox2.Click += new System.EventHandler(this.pnlBaseCamp_Click);
            // 
            // lblBCSubtext
            // 
            resources.ApplyResources(this.lblBCSubtext, "lblBCSubtext");
            this.lblBCSubtext.Name = "lblBCSubtext";
            this.lblBCSubtext.TabStop = true;
            this.lblBCSubtext.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lblBCSubtext_LinkClicked);
            // 
            // lblBCHeader
            // 
            resources.ApplyResources(this.lblBCHeader, "lblBCHeader");
            this.lblBCHeader.Name = "lblBCHeader";
            // 
            // AutoloaderStatus
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxDetails);
            this.Controls.Add(this.lblTransferRate);
            this.Controls.Add(this.lblTimeLeft);
            this.Controls.Add(this.lblPctCompleted);
            this.Controls.Add(this.lblEstTimeLeft);
            this.Controls.Add(this.lblPct);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.pnlPardigmPlus);
            this.Controls.Add(this.pbrTotalFile);
            this.Controls.Add(this.lblTotalFile);
            this.Controls.Add(this.lblSingleFile);
            this.Controls.Add(this.pnlProgress);
            this.Controls.Add(this.pnlBaseCamp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "AutoloaderStatus";
            this.Activated += new System.EventHandler(this.AutoloaderStatus_Activated);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.AutoloaderStatus_Closing);
            this.Load += new System.EventHandler(this.AutoloaderStatus_Load);
            this.pnlPardigmPlus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picParadigmPlus)).EndInit();
            this.gbxDetails.ResumeLayout(false);
            this.gbxDetails.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picFENMEROIcon)).EndInit();
            this.pnlProgress.ResumeLayout(false);
            this.pnlProgress.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.pnlBaseCamp.ResumeLayout(false);
            this.pnlBaseCamp.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
		private const int iNoClose = 0x200;
		private System.Windows.Forms.Label lblFileTypeHdr;
        private System.Windows.Forms.Label lblStatusHdr;
        private System.Windows.Forms.Label lblFileNameHdr;
        
        private System.Windows.Forms.Label lblFileName;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblFileType;
        private System.Windows.Forms.ProgressBar pbrSingleFile;
        private System.Windows.Forms.ProgressBar pbrTotalFile;
        private System.Windows.Forms.Label lblPct;
        private System.Windows.Forms.Label lblPctCompleted;
        private System.Windows.Forms.Label lblTransferRate;
        private System.Windows.Forms.Label lblEstTimeLeft;
        private System.Windows.Forms.Label lblTimeLeft;
        private int m_nCurrentTotalFile;
        private int m_nCurrentSingleFile;
        private int m_nCounterTotalFile;
        private int m_nCounterSingleFile;
        private string m_sImageDirectory;
        private string[] m_arParameters;
        private System.Windows.Forms.DialogResult m_dlgResult;
        private System.Windows.Forms.Label lblProgressHdr;
        private System.Windows.Forms.Label lblProgress;
        private System.Windows.Forms.PictureBox picParadigmPlus;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Panel pnlProgress;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Panel pnlBaseCamp;
        private System.Windows.Forms.Label lblBCHeader;
        private System.Windows.Forms.PictureBox picFENMEROIcon;
        private System.Windows.Forms.LinkLabel lblBCSubtext;
        private bool m_bShowBaseCampLink = false;
        private BrandingConfiguration m_oBrandingConfiguration;
        private System.Windows.Forms.PictureBox pictureBox2;
        private System.Windows.Forms.PictureBox pictureBox3;

    }
}
