/*
 * Shows a Windows Forms progress dialog for an autoloader whose work runs on another thread. A
 * helper class wraps the dialog's update methods in delegates, and the worker marshals them onto
 * the dialog's thread through Control.Invoke. The worker first sets up the single-file and total
 * progress bars, then calls the update methods, which count calls and step a bar once per
 * configured number of calls. Cancelling, from the button or a file-system event, sets a locked
 * Canceled flag, records exit code 6, raises the static and then the instance cancel event, and
 * sets DialogResult to Cancel. RunDelegateOnThreadedUI runs nothing and returns null until the
 * Load handler marks the UI created, and again once Canceled is set.
 */
using System;
using System.Diagnostics;
using System.Threading;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using System.Security;


namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Autoloader Status form class is used as a Threaded UI in the running thread of Autoloader via Delegate
    /// </summary>
    public class AutoloaderStatus : Form, IAutoloaderThread
    {
#region Constants
        /// <summary>
        /// Class style used in CreateParams; it is assigned rather than combined with the base
        /// style, so it is the only class style bit the window is created with.
        /// </summary>
        private const int iNoClose = 0x200;
#endregion
#region Delegates
        #region No Parameter Delegates
        /// <summary>
        /// The delegate types below match the signatures of this form's public methods, so the
        /// helper class can build instances of them and hand them to Control.Invoke from the worker
        /// thread.
        /// </summary>
        public delegate void NoParameterDelegate();

        /// <summary>
        /// Invoke hands the result back as object; the helper uses this type to read the total
        /// bar's value.
        /// </summary>
        public delegate object NoParameterDelegateReturnsObject();
        #endregion No Parameter Methods

        #region Setup Progressbar Delegates
        /// <summary>
        /// Both setup delegates share one signature; their last argument becomes the number of
        /// update calls per bar step, not the bar's Step.
        /// </summary>
        public delegate void SetupSingleProgressBarDelegate(int nMin, int nMax, int nStep);

        public delegate void SetupTotalProgressBarDelegate(int nMin, int nMax, int nStep);
        #endregion Setup Progressbar Methods

        #region Update status text delegates
        public delegate void UpdateControlDelegateString(string value);

        /// <summary>
        /// Parameterless updates step a bar only after the configured number of calls.
        /// </summary>
        public delegate void UpdateSingleProgressBarDelegate();

        public delegate void UpdateTotalProgressBarDelegate();

        /// <summary>
        /// Serves both the step-size overload of the single-bar update and the exit-code setter.
        /// </summary>
        public delegate void UpdateControlDelegateInt(int value);

        public delegate void UpdateControlDelegateBool(bool value);
        #endregion Update status text delegates


        /// <summary>
        /// Signature of the two cancel events that CancelAutoloader raises.
        /// </summary>
        public delegate void OnCancelAutoloader();

        /// <summary>
        /// Per-instance event, raised after the static one.
        /// </summary>
        public event AutoloaderStatus.OnCancelAutoloader AutoloaderCanceled;

        /// <summary>
        /// Being static, this event is shared by every instance, so a handler added here hears a
        /// cancel from any AutoloaderStatus form; it fires first.
        /// </summary>
        public static event AutoloaderStatus.OnCancelAutoloader CancelingAutoloader;
        #endregion Delegate Methods for Autolaoder

#region Member Variables
        // The membervariables are private and use the synchronized blocks
        // of C# for locking. This way it would be thread safe.
        private bool m_bCanceling;
        /// <summary>
        /// Set true only at the end of the Load handler and read through the locked UICreated
        /// property, which the helper checks before each Invoke.
        /// </summary>
        private bool m_bUICreated;
        private Label lblTotalFile;
        private Button btnCancel;
        private GroupBox gbxDetails;
        private Label lblSingleFile;
        private Panel pnlPardigmPlus;
        private Panel pnlProgress;
        private ImageList imageList1;
        private Label lblProgressHdr;
        private Label lblProgress;
        private PictureBox picParadigmPlus;
        private System.ComponentModel.IContainer components;
        private Label lblFileTypeHdr;
        private Label lblStatusHdr;
        private Label lblFileNameHdr;
        private Label lblFileName;
        private Label lblStatus;
        private Label lblFileType;
        private ProgressBar pbrSingleFile;
        private ProgressBar pbrTotalFile;
        private Label lblPct;
        private Label lblPctCompleted;
        private Label lblTransferRate;
        private Label lblEstTimeLeft;
        private Label lblTimeLeft;
        /// <summary>
        /// Counts calls since the total bar last stepped, starting at 1; m_nCounterTotalFile holds
        /// how many calls make one step. The single-file pair below works the same way.
        /// </summary>
        private int m_nCurrentTotalFile;
        private int m_nCurrentSingleFile;
        private int m_nCounterTotalFile;
        private int m_nCounterSingleFile;
        /// <summary>
        /// Folder joined with a backslash to the logo and icon file names. ImageDirectory can
        /// replace it, and the change counts only if made before Load.
        /// </summary>
        private string m_sImageDirectory;
        private string[] m_arParameters;
        /// <summary>
        /// Result chosen by this form and exposed as StatusResult; it stays None until the
        /// close-by-delegate, cancel or Closing path sets it.
        /// </summary>
        private DialogResult m_dlgResult;
        private PictureBox pictureBox1;
        private Panel pnlBaseCamp;
        private Label lblBCHeader;
        private PictureBox picFENMEROIcon;
        private LinkLabel lblBCSubtext;
        /// <summary>
        /// When true at Load, the link panel replaces the progress panel.
        /// </summary>
        private bool m_bShowBaseCampLink;
        /// <summary>
        /// Defaults to true. The constructor overload or ShowCancelButton can change it, and it
        /// takes effect only when Load sets the button's visibility.
        /// </summary>
        private bool m_bShowCancelButton = true;
        /// <summary>
        /// Read only by UpdateBranding during Load.
        /// </summary>
        private BrandingConfiguration m_oBrandingConfiguration;
#endregion Member Variables

#region Init
     
        /// <summary>
        /// InitializeComponent runs first so the controls exist before they are touched. The
        /// branding object is only stored here and applied at Load.
        /// </summary>
        public AutoloaderStatus(BrandingConfiguration brandingConfiguration, string imageDirectory)
        {
            InitializeComponent();
            m_oBrandingConfiguration = brandingConfiguration;

            m_arParameters = null;
            m_sImageDirectory = imageDirectory;
            m_dlgResult = DialogResult.None;
            m_nCurrentTotalFile = 0;
            m_nCurrentSingleFile = 0;
            m_nCounterTotalFile = 0;
            m_nCounterSingleFile = 0;
            m_bShowBaseCampLink = false;
            picFENMEROIcon.Cursor = Cursors.Hand;
        }

        /// <summary>
        /// Chains to the main constructor, then replaces the cancel-button default; this has to
        /// happen before the form loads to change the button's visibility.
        /// </summary>
        public AutoloaderStatus(BrandingConfiguration brandingConfiguration, string imageDirectory, bool showCancelButton)
            : this(brandingConfiguration, imageDirectory)
        {
            m_bShowCancelButton = showCancelButton;
        }

        /// <summary>
        /// WinForms reads this when it creates the window handle, so the style applies from the
        /// first time the form is shown.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.ClassStyle = iNoClose; //Disable close button
                return cp;
            }
        }

        /// <summary>
        /// The components container holds imageList1, which was created with it; child controls are
        /// disposed by the base Form through its Controls collection.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-style setup. Most sizes, texts and images come from the form's resources
        /// through ApplyResources, and layout stays suspended while controls are added. It wires up
        /// the cancel button, the two clickable pictures, the link label, Load and Closing. The
        /// link panel is built here, and Load makes it visible when the link flag is set.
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
            this.lblBCSubtext = new System.Windows.Forms.LinkLabel();
            this.lblBCHeader = new System.Windows.Forms.Label();
            this.pnlPardigmPlus.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picParadigmPlus)).BeginInit();
            this.gbxDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picFENMEROIcon)).BeginInit();
            this.pnlProgress.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.pnlBaseCamp.SuspendLayout();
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
            this.pnlProgress.Controls.Add(this.pictureBox1);
            this.pnlProgress.Controls.Add(this.lblProgressHdr);
            this.pnlProgress.Controls.Add(this.lblProgress);
            this.pnlProgress.Name = "pnlProgress";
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
            this.pnlBaseCamp.Controls.Add(this.lblBCSubtext);
            this.pnlBaseCamp.Controls.Add(this.lblBCHeader);
            this.pnlBaseCamp.Controls.Add(this.picFENMEROIcon);
            this.pnlBaseCamp.Name = "pnlBaseCamp";
            // 
            // lblBCSubtext
            // 
            resources.ApplyResources(this.lblBCSubtext, "lblBCSubtext");
            this.lblBCSubtext.Name = "lblBCSubtext";
            this.lblBCSubtext.TabStop = true;
            this.lblBCSubtext.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(lblBCSubtext_LinkClicked);
            // 
            // lblBCHeader
            // 
            resources.ApplyResources(this.lblBCHeader, "lblBCHeader");
            this.lblBCHeader.Name = "lblBCHeader";
            // 
            // AutoloaderStatus
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.pnlProgress);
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
            this.Controls.Add(this.pnlBaseCamp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "AutoloaderStatus";
            this.Load += new System.EventHandler(this.AutoloaderStatus_Load);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.AutoloaderStatus_Closing);
            this.pnlPardigmPlus.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picParadigmPlus)).EndInit();
            this.gbxDetails.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.picFENMEROIcon)).EndInit();
            this.pnlProgress.ResumeLayout(false);
            this.pnlProgress.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.pnlBaseCamp.ResumeLayout(false);
            this.pnlBaseCamp.PerformLayout();
            this.ResumeLayout(false);

        }
#endregion

#region Member Methods
        /// <summary>
        /// The signature fits FileSystemEventHandler, so this can be attached to a
        /// FileSystemWatcher event. It ignores its arguments and runs the same cancel path as the
        /// button, on whichever thread raised the event.
        /// </summary>
        public void CancelAutoloader(object source, FileSystemEventArgs e)
        {
            CancelAutoloader();
        }

#region IAutoloaderThread Interface's Member Methods
        /// <summary>
        /// Interface member method of IAutoloaderThread.
        /// Intended to Initialize any necessary member class(es) variables that are to be used by 
        /// Invoker Thread before the start of Worker Thread
        /// </summary>
        public void InitializeThread()
        {

        }

        /// <summary>
        /// Interface member method for IAutoloaderThread.
        /// This new method is an interface invoked method that handles Invoker thread's processing
        /// after Worker thread has been aborted
        /// </summary>
        public void AbortThread()
        {

        }
#endregion IAutoloaderThread Interface's Member Methods
#endregion

#region Properties
        /// <summary>
        /// Locks on the form instance so that the worker thread, reading in
        /// RunDelegateOnThreadedUI, sees the value the UI thread wrote in Load.
        /// </summary>
        public bool UICreated
        {
            get
            {
                bool bResult;
                // << lock(this)
                lock (this)
                {
                    bResult = m_bUICreated;
                }
                // >> lock(this)
                return bResult;
            }

            set
            {
                // << lock(this)
                lock (this)
                {
                    m_bUICreated = value;
                }
                // >> lock(this)
            }
        }

        /// <summary>
        /// Uses the same lock as UICreated. CancelAutoloader sets it to true, and from then on
        /// RunDelegateOnThreadedUI stops invoking anything on the form.
        /// </summary>
        public bool Canceled
        {
            get
            {
                bool bResult;
                // << lock(this)
                lock (this)
                {
                    bResult = m_bCanceling;
                }
                // >> lock(this)
                return bResult;
            }

            set
            {
                // << lock(this)
                lock (this)
                {
                    m_bCanceling = value;
                }
                // >> lock(this)
            }
        }
#endregion Properties

#region Delegate Methods
        /// <summary>
        /// To close form via delegate
        /// </summary>
        public void CloseFormByDelegateOnly(bool bDownloadSuccess)
        {
            // Setting a form's DialogResult to anything but None closes a modally shown form, so
            // this records OK or Abort and also ends ShowDialog. The Closing handler then keeps
            // the value because it is no longer None.
            if (bDownloadSuccess)
            {
                m_dlgResult = DialogResult.OK;
            }
            else
            {
                m_dlgResult = DialogResult.Abort;
            }
            this.DialogResult = m_dlgResult;
        }

        /// <summary>
        /// Setup single file progress bar via delegate
        /// </summary>
        /// <param name="nMin"></param>
        /// <param name="nMax"></param>
        /// <param name="nSmallStep"></param>
        public void SetupProgressBarByDelegateOnly(int nMin, int nMax, int nSmallStep)
        {
            // Counting restarts at 1, so the first step comes after nSmallStep calls, and the
            // bar's Step is reset to 1. For example, nMin 0, nMax 40 and nSmallStep 5 need 200
            // update calls to fill the bar.
            m_nCurrentSingleFile = 1;
            m_nCounterSingleFile = nSmallStep;
            SetupProgressBar(pbrSingleFile, nMin, nMax, 1);   
        }

        /// <summary>
        /// Setup total file progress bar via delegate
        /// </summary>
        /// <param name="nMin"></param>
        /// <param name="nMax"></param>
        /// <param name="nSmallStep"></param>
        public void SetupTotalProgressBarByDelegateOnly(int nMin, int nMax, int nSmallStep)
        {
            // Same scheme as the single-file setup: with nMax 20 and nSmallStep 3, 60 update calls
            // fill the total bar.
            m_nCurrentTotalFile = 1;
            m_nCounterTotalFile = nSmallStep;
            SetupProgressBar(pbrTotalFile, nMin, nMax, 1);
        }

        /// <summary>
        /// Update single file progress bar via delegate
        /// </summary>
        public void UpdateProgressBarByDelegateOnly()
        {
            // Counts calls until the counter reaches the configured count, then steps the bar and
            // restarts at 1. With a count of 3, the first two calls only raise the counter to 2
            // and 3, and the third steps the bar. A count of 1 or less steps on every call.
            if (m_nCurrentSingleFile < m_nCounterSingleFile)
            {
                m_nCurrentSingleFile++;
            }
            else
            {
                IncrementProgressBar(pbrSingleFile);
                m_nCurrentSingleFile = 1;
            }
        }

        /// <summary>
        /// Overloaded Update single file progress bar via delegate
        ///     for managed code
        /// </summary>
        public void UpdateProgressBarByDelegateOnly(int nStep)
        {
            // Replaces the bar's Step, so later parameterless updates also move by nStep until
            // SetupProgressBarByDelegateOnly resets it to 1. The call counter is bypassed here.
            pbrSingleFile.Step = nStep;
            IncrementProgressBar(pbrSingleFile);
        }

        /// <summary>
        /// Update total file progress bar via delegate
        /// </summary>
        public void UpdateTotalProgressBarByDelegateOnly()
        {
            // Same counting as the single-file update, using the total-bar counter pair.
            if (m_nCurrentTotalFile < m_nCounterTotalFile)
            {
                m_nCurrentTotalFile++;
            }
            else
            {
                IncrementProgressBar(pbrTotalFile);
                m_nCurrentTotalFile = 1;
            }
        }

        /// <summary>
        /// Get Single Progress Bar's Maximum value
        /// </summary>
        public int MaxProgressBarValue
        {
            get
            {
                // A fixed number, not read from pbrSingleFile.Maximum; the setup call sets the
                // bar's actual maximum.
                return 40;
            }
        }

        /// <summary>
        /// Get Total Progress Bar's Maximum value
        /// </summary>
        public int MaxTotalProgressBarValue
        {
            get
            {
                // Also fixed, independent of the total bar's current Maximum.
                return 20;
            }
        }

        /// <summary>
        /// Get Single Progress Bar's Current value
        /// </summary>
        /// <returns></returns>
        public int GetCurrentProcessBarValue()
        {
            // Returns the bar position, which counts steps, not update calls.
            return pbrSingleFile.Value;
        }

        public object GetCurrentTotalProgressBarValue()
        {
            // Boxed as object to fit NoParameterDelegateReturnsObject; through the helper the
            // result is null when the call is skipped, and otherwise it must be unboxed to int.
            return pbrTotalFile.Value;
        }

        /// <summary>
        /// Set the FileType TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetFileType(string value)
        {
            lblFileType.Text = value;
        }

        /// <summary>
        /// Set the FileName TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetFileName(string value)
        {
            lblFileName.Text = value;
        }

        /// <summary>
        /// Set the Status TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetStatus(string value)
        {
            lblStatus.Text = value;
        }

        /// <summary>
        /// Set the Estimated Time Left TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetEstTimeLeft(string value)
        {
            // Writes lblTimeLeft; lblEstTimeLeft keeps its resource text.
            lblTimeLeft.Text = value;
        }     

        /// <summary>
        /// Set the transfer rate TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetTransferRate(string value)
        {
            // Wraps the text the caller has already formatted, so "12.5" shows as "( 12.5 KB/sec
            // )".
            lblTransferRate.Text = "( " + value + " KB/sec )";
        }

        /// <summary>
        /// Set the Percent Completed TextBox value via delegate
        /// </summary>
        /// <param name="value"></param>
        public void SetPercentCompleted(string value)
        {
            lblPctCompleted.Text = value ;
        }

        /// <summary>
        /// Set or retrieve the values in a string array field. The string
        // array can be used by the caller (the owner of Autoloader instance)
        // for a purpose so the Autoloader can call back to the caller with
        // some feedback
        /// </summary>
        public string[] ExtraParameters
        {
            get
            {
                return m_arParameters;
            }   
            set
            { 
                // Stores the array reference as given; nothing in this form reads it.
                m_arParameters = value;
            }
        }

        /// <summary>
        /// Sets the Application Name string in the UI
        /// </summary>
        /// <param name="value"></param>
        public void SetApplicationName(string value)
        {
            // Appends to the existing resource text instead of replacing it, so each call adds
            // another name followed by "..."; UpdateBranding calls it on each Load event.
            lblProgress.Text += value + "...";
        }

        /// <summary>
        /// Sets the Application Logo Image in the UI
        /// </summary>
        /// <param name="value"></param>
        public void SetApplicationLogo(string value)
        {
            // The path is plain concatenation with a backslash. If the file is missing, the image
            // from the resources stays in place.
            string sLogo = m_sImageDirectory + @"\" + value;
            if(File.Exists(sLogo))
            {
                picParadigmPlus.Image = Image.FromFile(sLogo);
            }
        }

        /// <summary>
        /// Sets the Application Icon Image in the UI
        /// </summary>
        /// <param name="value"></param>
        public void SetApplicationIcon(string value)
        {
            // If the icon file is missing, the form keeps its current icon.
            string sIcon = m_sImageDirectory + @"\" + value;
            if (File.Exists(sIcon))
            {
                this.Icon = new Icon(sIcon);
            }
        }

        /// <summary>
        /// Sets the vendor logo visibility in the lower right-hand of the form
        /// </summary>
        /// <param name="visible"></param>
        public void SetFenmeroLogoVisibility(bool visible)
        {
            // UpdateBranding passes the negation of the branding's hide flag, so the logo shows
            // unless the configuration hides it.
            pictureBox1.Visible = visible;
        }

        /// <summary>
        /// Disables Cancel Button in the form
        /// </summary>
        public void DisableCancelButton()
        {
            // Changes only Enabled; visibility is set once at Load from ShowCancelButton.
            btnCancel.Enabled = false;
        }

        /// <summary>
        /// Enables Cancel Button in the form
        /// </summary>
        public void EnableCancelButton()
        {
            btnCancel.Enabled = true;
        }

        /// <summary>
        /// Handler for sets the full path of the image icon file name to the Autoloader's form
        /// </summary>
        public string ImageDirectory
        {
          // Write-only. It matters only if set before Load, when UpdateBranding resolves the icon
          // and logo paths.
          set { m_sImageDirectory = value; }
        }

        /// <summary>
        /// Getter for outputingt the dialog result of the Autoloader status form
        /// </summary>
        public DialogResult StatusResult
        {
            // Stays None until CloseFormByDelegateOnly, CancelAutoloader or the Closing handler
            // sets the backing field.
            get { return m_dlgResult; }
        }

        /// <summary>
        /// A read only property that returns the current
        // exit code of autoloaderstatus
        /// </summary>
        public int ExitCode
        {
            // Starts at 0. CancelAutoloader sets it to 6, and UpdateExitCode sets any other value
            // through the helper's int delegate.
            get;
            private set;
        }
#endregion Delegate Methods

#region Event Handling Methods

        /// <summary>
        /// Setter. Sets whether or not to show the basecamp download link.
        /// </summary>
        public bool ShowBaseCampLink
        {
            // Read only in the Load handler, so changing it after Load does not switch the panels.
            get { return m_bShowBaseCampLink; }
            set { m_bShowBaseCampLink = value; }
        }

        /// <summary>
        /// Determines whether or not to show the Cancel Button
        /// </summary>
        public bool ShowCancelButton
        {
            get { return m_bShowCancelButton; }
            set { m_bShowCancelButton = value; }
        }

        /// <summary>
        /// Sets the Exit Code
        /// </summary>
        public void UpdateExitCode(int ExitCode)
        {
            // The last write wins, so a cancel after this call overwrites the code with 6.
            this.ExitCode = ExitCode;
        }
#endregion Event Handling Methods

#region Private Method
        // Our private helper methods, use these not the above methods.
        private void SetupProgressBar(ProgressBar pbr, int nMin, int nMax, int nBigStep)
        {
            // Value goes back to 0 and Step to the given size before the range changes.
            pbr.Value = 0;
            pbr.Step = nBigStep;
            pbr.Minimum = nMin;
            pbr.Maximum = nMax;
            // Update repaints invalidated areas at once instead of waiting for the message loop.
            this.Update();
        }

        private void IncrementProgressBar(ProgressBar pbr)
        {
            // Once Value reaches Maximum, further calls do nothing and skip the repaint.
            if (pbr.Value < pbr.Maximum)
            {
                pbr.PerformStep();
                this.Update();
            }
        }

        /// <summary>
        /// The button also has DialogResult Cancel, so a click closes a modal form;
        /// CancelAutoloader sets the same result.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            CancelAutoloader();

        }

        public void CancelAutoloader()
        {
            // The flag is set first, so any Invoke tried by event handlers or the worker after
            // this point is skipped by RunDelegateOnThreadedUI.
            this.Canceled = true;
            // Marks the cancel and replaces any code set earlier through UpdateExitCode.
            ExitCode = 6;
            // The static event fires before the instance event, and the null checks skip events
            // that have no subscribers.
            if (CancelingAutoloader != null)
            {
                CancelingAutoloader.Invoke();
            }

            if (AutoloaderCanceled != null)
            {
                AutoloaderCanceled.Invoke();
            }
            // DialogResult is set last, so a modally shown form closes only after both events'
            // handlers have run.
            m_dlgResult = DialogResult.Cancel;
            this.DialogResult = m_dlgResult;
        }

        private void AutoloaderStatus_Closing(object sender, CancelEventArgs e)
        {
            // A close that came through neither the delegate nor the cancel path is recorded as
            // Cancel, while an earlier OK or Abort is kept. Canceled is not set here.
            if (m_dlgResult == DialogResult.None)
            {
                m_dlgResult = DialogResult.Cancel;
            }
            this.DialogResult = m_dlgResult;
        }

        private void AutoloaderStatus_Load(object sender, EventArgs e)
        {
            // Branding is applied here rather than in the constructor, so ImageDirectory or other
            // setters used before showing the form take effect.
            UpdateBranding();
            if (ShowBaseCampLink)
            {
                // The link panel takes the progress panel's place, and lblSingleFile takes on the
                // link panel's background colour.
                pnlProgress.Visible = false;
                pnlBaseCamp.Visible = true;
                lblSingleFile.BackColor = pnlBaseCamp.BackColor;
            }

            btnCancel.Visible = ShowCancelButton;
            // Set last, so helper calls get through only after branding and layout are done.
            this.UICreated = true;
        }

        private void UpdateBranding()
        {
            // Applies the icon, logo, name text and logo visibility in that order, all read from
            // the stored branding configuration.
            SetApplicationIcon(m_oBrandingConfiguration.ApplicationIcon);
            SetApplicationLogo(m_oBrandingConfiguration.ApplicationLogo);
            SetApplicationName(m_oBrandingConfiguration.ApplicationName);
            SetFenmeroLogoVisibility(!m_oBrandingConfiguration.HideFenmeroLogo);
        }

        private void Logo_Click(object sender, EventArgs e)
        {
            // Process.Start runs on a new thread so the UI thread does not wait for the browser to
            // launch; a new Thread is a foreground thread by default.
            Thread thdInstance = new Thread(new ParameterizedThreadStart(LaunchWebBrowser)); 
            thdInstance.Start("http://www.vendorsite.example");
        }

        private void pnlBaseCamp_Click(object sender, EventArgs e)
        {
            // Wired to the icon picture's Click event, not the panel's, and opens the same address
            // as the link label.
            Thread thdInstance = new Thread(new ParameterizedThreadStart(LaunchWebBrowser));
            thdInstance.Start("http://www.vendorsite.example/BaseCampDownload.aspx");
        }

        /// <summary>
        /// Method to launch web browser given an object URL. If URL is an empty string or null, we don't launch a web browser.
        /// </summary>
        /// <param name="oURL"></param>
        private void LaunchWebBrowser(object oURL)
        {
            // The as operator yields null for a non-string argument, so null, empty and non-string
            // values all skip the launch.
            string sURL = oURL as string;
            if (!string.IsNullOrEmpty(sURL))
            {
                Process.Start(sURL);
            }
        }

        private void lblBCSubtext_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Starts the browser on its own thread, like the picture click handlers.
            Thread thdInstance = new Thread(new ParameterizedThreadStart(LaunchWebBrowser));
            thdInstance.Start("http://www.vendorsite.example/BaseCampDownload.aspx");
        }
#endregion
    }
#region AutoloaderThreadHelper class
    /// <summary>
    /// Bundles one delegate per form method so a worker thread can pass them to
    /// RunDelegateOnThreadedUI.
    /// </summary>
    public class AutoloaderStatusThreadHelper
    {

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Thread"></param>
        public AutoloaderStatusThreadHelper(IAutoloaderThread Thread)
        {
            //Typecast it to our interface
            oTStatus = Thread;
            // The cast throws InvalidCastException unless the IAutoloaderThread passed in is an
            // AutoloaderStatus.
            oThreadedUI = ((AutoloaderStatus)oTStatus);

            //Create delegates
            oDSetupSetupProgressBar = new AutoloaderStatus.SetupSingleProgressBarDelegate(oThreadedUI.SetupProgressBarByDelegateOnly);
            // Every delegate is bound to this one form instance, and each has to go through
            // RunDelegateOnThreadedUI because its target method touches controls.
            oDSetupSetupTotalProgressBar = new AutoloaderStatus.SetupTotalProgressBarDelegate(oThreadedUI.SetupTotalProgressBarByDelegateOnly);
            oDUpdateStatus = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetStatus);
            oDSetPercentCompleted = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetPercentCompleted);
            oDSetEstTimeLeft = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetEstTimeLeft);
            oDSetTransferRate = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetTransferRate);
            oDSetFileName = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetFileName);
            oDSetFileType = new AutoloaderStatus.UpdateControlDelegateString(oThreadedUI.SetFileType);
            oDUpdateProgressBar = new AutoloaderStatus.UpdateSingleProgressBarDelegate(oThreadedUI.UpdateProgressBarByDelegateOnly);
            oDUpdateTotalProgressBar = new AutoloaderStatus.UpdateTotalProgressBarDelegate(oThreadedUI.UpdateTotalProgressBarByDelegateOnly);
            oDCloseForm = new AutoloaderStatus.UpdateControlDelegateBool(oThreadedUI.CloseFormByDelegateOnly);
            oDEnableCancelBtn = new AutoloaderStatus.NoParameterDelegate(oThreadedUI.EnableCancelButton);
            oDDisableCancelBtn = new AutoloaderStatus.NoParameterDelegate(oThreadedUI.DisableCancelButton);            
            // The delegate's int signature selects the step-size overload of
            // UpdateProgressBarByDelegateOnly.
            oDUpdateProgressBarInt = new AutoloaderStatus.UpdateControlDelegateInt(oThreadedUI.UpdateProgressBarByDelegateOnly);
            oDGetCurrentTotalProgressBarValue = new AutoloaderStatus.NoParameterDelegateReturnsObject(oThreadedUI.GetCurrentTotalProgressBarValue);
            oDUpdateExitCode = new AutoloaderStatus.UpdateControlDelegateInt(oThreadedUI.UpdateExitCode);
            // Because the helper refuses to invoke once Canceled is true, a second cancel through
            // this delegate does nothing.
            oDCancelAutoloader = new AutoloaderStatus.NoParameterDelegate(oThreadedUI.CancelAutoloader);
        }

        /// <summary>
        /// Static helper method that invokes given delegate on a threaded UI  with no parameter.
        /// </summary>
        /// <param name="threadedDialog"></param>
        /// <param name="inputDelegate"></param>
        /// <param name="options"></param>
        /// <returns></returns>
        public static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, object[] options)
        {
            // Invoke blocks until the UI thread has run the delegate and returns its result, or
            // null for void targets. Before Load finishes, or after a cancel, nothing runs and
            // null comes back, so a caller cannot tell a skipped call from a void one.
            if (threadedDialog.UICreated && (!threadedDialog.Canceled))
            {
                // A null array means a call with no arguments, which fits only parameterless
                // delegates.
                if (options != null)
                {
                    return threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    return threadedDialog.Invoke(inputDelegate);
                }
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Static helper method that invokes given delegate on a threaded UI  with one parameter.
        /// </summary>
        /// <param name="threadedDialog"></param>
        /// <param name="inputDelegate"></param>
        /// <param name="option"></param>
        /// <returns></returns>
        public static object RunDelegateOnThreadedUI(AutoloaderStatus threadedDialog, Delegate inputDelegate, object option)
        {
            // Wraps the single argument in an array, so a null option is passed as one null
            // argument. An argument whose static type is object[] binds to the other overload;
            // cast it to object to pass it as one value.
            if (threadedDialog.UICreated && (!threadedDialog.Canceled))
            {
                object[] options = { option };
                return threadedDialog.Invoke(inputDelegate, options);
            }
            else
            {
                return null;
            }
        }

        #region Data Members
        /// <summary>
        /// The same object as oThreadedUI, held under its interface type.
        /// </summary>
        public IAutoloaderThread oTStatus;
        public AutoloaderStatus oThreadedUI;
        /// <summary>
        /// Public fields, each set once in the constructor and meant to be passed to
        /// RunDelegateOnThreadedUI together with oThreadedUI.
        /// </summary>
        public AutoloaderStatus.SetupSingleProgressBarDelegate oDSetupSetupProgressBar;
        public AutoloaderStatus.SetupTotalProgressBarDelegate oDSetupSetupTotalProgressBar;
        public AutoloaderStatus.UpdateControlDelegateString oDUpdateStatus;
        public AutoloaderStatus.UpdateControlDelegateString oDSetPercentCompleted;
        public AutoloaderStatus.UpdateControlDelegateString oDSetEstTimeLeft;
        public AutoloaderStatus.UpdateControlDelegateString oDSetTransferRate;
        public AutoloaderStatus.UpdateControlDelegateString oDSetFileName;
        public AutoloaderStatus.UpdateControlDelegateString oDSetFileType;
        public AutoloaderStatus.UpdateSingleProgressBarDelegate oDUpdateProgressBar;
        public AutoloaderStatus.UpdateTotalProgressBarDelegate oDUpdateTotalProgressBar;
        public AutoloaderStatus.UpdateControlDelegateBool oDCloseForm;
        public AutoloaderStatus.NoParameterDelegate oDEnableCancelBtn;
        public AutoloaderStatus.NoParameterDelegate oDDisableCancelBtn;
        public AutoloaderStatus.UpdateControlDelegateInt oDUpdateProgressBarInt;
        public AutoloaderStatus.NoParameterDelegateReturnsObject oDGetCurrentTotalProgressBarValue;
        public AutoloaderStatus.UpdateControlDelegateInt oDUpdateExitCode;
        public AutoloaderStatus.NoParameterDelegate oDCancelAutoloader;
        #endregion Data Members
    }
#endregion AutoloaderThreadHelper class
}
