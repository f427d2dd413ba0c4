/*
 * Shows a fixed dialog that reports update download progress, with a single-file bar, an overall
 * bar, file details, branding and an optional cancel button. A worker thread drives it through the
 * ...ByDelegateOnly methods and the setters. The static helpers marshal those calls onto the UI
 * thread, and only after Load has set UICreated and until a cancel sets Canceled. Each bar moves
 * one step per a configured number of update calls, not per call. Cancelling records a cancel type
 * and exit code, raises the cancel events and closes with Cancel; CloseFormByDelegateOnly closes
 * with OK or Abort instead.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using Microsoft.Win32;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Summary description for AutoloaderStatus.
    /// </summary>
    public partial class AutoloaderStatus : System.Windows.Forms.Form, IAutoloaderThread
    {
        #region "ThreadControl variables"

        /// <summary>
        /// Read and written under lock(this) through Canceled, since the worker thread checks it
        /// while the UI thread sets it.
        /// </summary>
        private bool m_bCanceling;
        /// <summary>
        /// Set only at the end of Load; the helpers skip every Invoke until it is true.
        /// </summary>
        private bool m_bUICreated;    // Add support for indicating whether the UI has been created

        #endregion
        /// <summary>
        /// Builds the controls, stores the branding and the folder used to resolve logo and icon
        /// file names, resets the counters, then overwrites the control captions with localized
        /// strings.
        /// </summary>
        public AutoloaderStatus(BrandingConfiguration brandingConfiguration, string imageDirectory)
        {
            //
            // Required for Windows Form Designer support
            //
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

            // update control text with localized texts
            this.btnCancel.Text = Resources.Strings.Cancel;
            // These assignments replace the captions applied from resources in
            // InitializeComponent; the lblProgress text set here is later used as a format string
            // by SetApplicationName.
            this.gbxDetails.Text = Resources.Strings.Details;
            this.lblBCHeader.Text = Resources.Strings.TiredOfWaitingForUpdates;
            this.lblBCSubtext.Text = Resources.Strings.ClickToDownloadBaseCampAFreeToolThatSavesYouTime;
            this.lblEstTimeLeft.Text = Resources.Strings.DownloadTimeRemaining;
            this.lblFileNameHdr.Text = Resources.Strings.Filename;
            this.lblFileTypeHdr.Text = Resources.Strings.Downloading;
            this.lblPct.Text = Resources.Strings.PercentCompleted;
            this.lblProgress.Text = Resources.Strings.IsUpdatingYourApplication;
            this.lblProgressHdr.Text = Resources.Strings.Progress;
            this.lblSingleFile.Text = Resources.Strings.ProgressSingleFile;
            this.lblStatusHdr.Text = Resources.Strings.Status;
            this.lblTotalFile.Text = Resources.Strings.OverallProgress;
            this.CancelType = AutoloaderBaseCampCancelType.None;
        }

        /// <summary>
        /// The chained constructor runs first, so the flag set here overrides the field's default
        /// of true; it reaches the button in Load and on each activation.
        /// </summary>
        public AutoloaderStatus(BrandingConfiguration brandingConfiguration, string imageDirectory, bool showCancelButton) :this (brandingConfiguration, imageDirectory){
            m_bShowCancelButton = showCancelButton;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams p = base.CreateParams;
                // Replaces the window class style with iNoClose outright instead of combining it
                // with the base style bits.
                p.ClassStyle = iNoClose;
                return p;
            }
        }

        private void AutoloaderStatus_Activated(object sender, EventArgs e)
        {
            // Reapplies the flag on every activation, so a change to ShowCancelButton after Load
            // takes effect the next time the form is activated.
            btnCancel.Visible = ShowCancelButton;
            Application.DoEvents();
        }

        public void CancelAutoloader(object source, FileSystemEventArgs e)
        {
            // Its signature fits a FileSystemEventHandler, so a file-system watcher can trigger a
            // cancel, recorded as UserUpdateNow rather than UserCanceled.
            CancelAutoloader(AutoloaderBaseCampCancelType.UserUpdateNow);
        }

        #region IAutoloaderThread Members
        public void InitializeThread()
        {
        }

        public void AbortThread()
        {
        }

        /// <summary>
        /// This is a check to let the main application know
        /// whether the UI thread has been created or not.
        /// In this case, we have to know if the "this" 
        /// reference is valid before sending messages to 
        /// the Form.
        /// </summary>
        public bool UICreated
        {
            get
            {
                lock (this)
                {
                    return m_bUICreated;
                }
            }

            set
            {
                lock (this)
                {
                    m_bUICreated = value;
                }
            }
        }

        public bool Canceled
        {
            get
            {
                lock (this)
                {
                    return m_bCanceling;
                }
            }

            set
            {
                lock (this)
                {
                    m_bCanceling = value;
                }
            }
        }

        #endregion



        /// <summary>
        /// This works nicely when the setup fails.  However, it does not work for setups that
        /// ran successful.  (The dialog box keeps hanging.)  Work around this by using
        /// another method to actually call this.Close along with this method.
        /// </summary>
        public void CloseFormByDelegateOnly(bool bDownloadSuccess)
        {
            if (bDownloadSuccess)
            {
                m_dlgResult = DialogResult.OK;
            }
            else
            {
                m_dlgResult = DialogResult.Abort;
            }
            // Setting DialogResult closes the form when it is shown modally; the value is also
            // kept in m_dlgResult so StatusResult and the Closing handler see it.
            DialogResult = m_dlgResult;
        }

        public void SetupProgressBarByDelegateOnly(int nMin, int nMax, int nSmallStep)
        {
            // Starting the counter at 1 with a limit of nSmallStep makes the bar move once every
            // nSmallStep update calls; the bar's own step is fixed at 1 over the range nMin to
            // nMax.
            m_nCurrentSingleFile = 1;
            m_nCounterSingleFile = nSmallStep;
            this.SetupProgressBar(pbrSingleFile, nMin, nMax, 1);
        }
        public void SetupTotalProgressBarByDelegateOnly(int nMin, int nMax, int nSmallStep)
        {
            m_nCurrentTotalFile = 1;
            m_nCounterTotalFile = nSmallStep;
            this.SetupProgressBar(pbrTotalFile, nMin, nMax, 1);
        }
        public void UpdateProgressBarByDelegateOnly()
        {
            // Example with a limit of 6: after setup the counter is 1, five calls raise it to 6,
            // and the sixth call steps the bar and resets it to 1. A limit of 1 or less steps the
            // bar on every call.
            if (m_nCurrentSingleFile < m_nCounterSingleFile)
            {
                m_nCurrentSingleFile++;
                return;
            }
            else
            {
                this.IncrementProgressBar(pbrSingleFile);
                m_nCurrentSingleFile = 1;
            }

        }
        /// <summary>
        /// Bypasses the call counter and moves the single-file bar by nStep at once; the new step
        /// size stays in effect for later counted increments too.
        /// </summary>
        public void UpdateProgressBarByDelegateOnly(int nStep)
        {
            pbrSingleFile.Step = nStep;
            this.IncrementProgressBar(pbrSingleFile);

        }
        public void UpdateTotalProgressBarByDelegateOnly()
        {
            // Same counting as the single-file bar, using the total counters set by
            // SetupTotalProgressBarByDelegateOnly.
            if (m_nCurrentTotalFile < m_nCounterTotalFile)
            {
                m_nCurrentTotalFile++;
                return;
            }
            else
            {
                this.IncrementProgressBar(pbrTotalFile);
                m_nCurrentTotalFile = 1;
            }

        }

        /// <summary>
        /// Cap on the single-file bar range; InitializeProgressBar scales larger totals down to it.
        /// </summary>
        public int MaxProgressBarValue
        {
            get
            {
                return 40;
            }
        }
        /// <summary>
        /// Cap on the overall bar range, used the same way.
        /// </summary>
        public int MaxTotalProgressBarValue
        {
            get
            {
                return 20;
            }
        }

        public int GetCurrentProcessBarValue()
        {
            return pbrSingleFile.Value;
        }
        /// <summary>
        /// Returns the value boxed as an object, matching the shape of
        /// NoParameterDelegateReturnsObject.
        /// </summary>
        public Object GetCurrentTotalProgressBarValue()
        {
            return pbrTotalFile.Value;
        }

        public void SetFileType(string value)
        {
            this.lblFileType.Text = value;
        }
        public void SetFileName(string value)
        {
            this.lblFileName.Text = value;
        }
        public void SetStatus(string value)
        {
            this.lblStatus.Text = value;
        }
        public void SetEstTimeLeft(string value)
        {
            this.lblTimeLeft.Text = value;
        }
        public void SetTransferRate(string value)
        {
            // The value is wrapped as "( value KB/sec )", so the caller passes only the number.
            this.lblTransferRate.Text = "( " + value + " KB/sec )";
        }
        public void SetPercentCompleted(string value)
        {
            this.lblPctCompleted.Text = value;
        }

        public string[] ExtraParameters
        {
            get
            {
                return m_arParameters;
            }
            set
            {
                m_arParameters = value;
            }
        }

        public void SetApplicationName(string value)
        {
            // The current label text serves as the format string, so only the first call fills its
            // placeholder; later calls leave the label as it is while still updating the window
            // title.
            lblProgress.Text = string.Format(lblProgress.Text, value);
            this.Text = value;
        }

        public void SetApplicationLogo(string value)
        {
            // The file name is joined to the image directory with a backslash; if no such file
            // exists the current image is kept.
            String sSplashScreenGraphic = m_sImageDirectory + @"\" + value;
            if (File.Exists(sSplashScreenGraphic))
            {
                picParadigmPlus.Image = System.Drawing.Image.FromFile(sSplashScreenGraphic);
            }
        }

        public void SetApplicationIcon(string value)
        {
            // Likewise for the icon, which keeps its previous value when the file is missing.
            String iconPath = m_sImageDirectory + @"\" + value;
            if (File.Exists(iconPath))
            {
                this.Icon = new System.Drawing.Icon(iconPath);
            }
        }

        public void SetFenmeroLogoVisibility(bool visible)
        {
            pictureBox1.Visible = visible;
        }

        public void DisableCancelButton()
        {
            btnCancel.Enabled = false;
        }

        public void EnableCancelButton()
        {
            btnCancel.Enabled = true;
        }

        public string ImageDirectory
        {
            set
            {
                m_sImageDirectory = value;
            }
        }

        /// <summary>
        /// Holds the last result set by success, failure, cancel or closing; None until one of
        /// those happens.
        /// </summary>
        public System.Windows.Forms.DialogResult StatusResult
        {
            get
            {
                return m_dlgResult;
            }

        }

        /// <summary>
        /// Zero unless UpdateExitCode sets it; CancelAutoloader sets it to 6.
        /// </summary>
        public int ExitCode { get; private set; }

        /// <summary>
        /// Read only in Load, so it must be set before the form is shown.
        /// </summary>
        public bool ShowBaseCampLink
        {
            get
            {
                return m_bShowBaseCampLink;
            }
            set
            {
                m_bShowBaseCampLink = value;
            }
        }

        public bool ShowCancelButton
        {
            get { return m_bShowCancelButton; }
            set { m_bShowCancelButton = value; }
        }
        private bool m_bShowCancelButton = true;

        public void UpdateExitCode(int ExitCode)
        {
            this.ExitCode = ExitCode;
        }

        //=================================================
        // PRIVATE METHODS
        //=================================================

        private void SetupProgressBar(ProgressBar pbr, int nMin, int nMax, int nBigStep)
        {
            pbr.Value = 0;
            pbr.Step = nBigStep;
            pbr.Minimum = nMin;
            pbr.Maximum = nMax;
            // Forces an immediate repaint instead of waiting for the next paint message.
            this.Update();
        }

        private void IncrementProgressBar(ProgressBar pbr)
        {
            // Stops stepping once the bar is full, so extra update calls past the computed range
            // do nothing.
            if (pbr.Value < pbr.Maximum)
            {
                pbr.PerformStep();
                this.Update();
            }
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            CancelAutoloader(AutoloaderBaseCampCancelType.UserCanceled);
        }

        #region BaseCamp Support

        public event OnCancelAutoloader AutoloaderCanceled;
        public static event OnCancelAutoloader CancelingAutoloader;
        public AutoloaderBaseCampCancelType CancelType { get; private set; }

        /// <summary>
        /// Canceled is set first, so helper calls made from here on are dropped. The static event,
        /// shared by every instance, fires before this instance's event. The dialog then closes
        /// with Cancel.
        /// </summary>
        public void CancelAutoloader(AutoloaderBaseCampCancelType CancelType)
        {
            this.Canceled = true;
            this.CancelType = CancelType;
            this.ExitCode = 6;

            if (CancelingAutoloader != null)
            {
                CancelingAutoloader(CancelType);
            }

            if (AutoloaderCanceled != null)
            {
                AutoloaderCanceled(CancelType);
            }

            m_dlgResult = DialogResult.Cancel;
            DialogResult = m_dlgResult;
        }

        private void AutoloaderStatus_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // A close that no code path gave a result to counts as Cancel.
            if (m_dlgResult == DialogResult.None)
            {
                m_dlgResult = DialogResult.Cancel;
            }

            DialogResult = m_dlgResult;
        }

        #endregion

        private void AutoloaderStatus_Load(object sender, EventArgs e)
        {
            Application.DoEvents();
            UpdateBranding();

            // When the link is wanted, pnlProgress is swapped for pnlBaseCamp and the single-file
            // label takes that panel's background.
            if (ShowBaseCampLink)
            {
                pnlProgress.Visible = false;
                pnlBaseCamp.Visible = true;
                lblSingleFile.BackColor = pnlBaseCamp.BackColor;
            }

            btnCancel.Visible = ShowCancelButton;

            // Set last, so the worker thread cannot update controls before branding and the panel
            // choice are done.
            UICreated = true;
        }

        private void UpdateBranding()
        {
            // update logo
            SetApplicationIcon(m_oBrandingConfiguration.ApplicationIcon);
            SetApplicationLogo(m_oBrandingConfiguration.ApplicationLogo);
            SetApplicationName(m_oBrandingConfiguration.ApplicationName);
            // The logo is shown unless the branding asks to hide it.
            SetFenmeroLogoVisibility(!m_oBrandingConfiguration.HideFenmeroLogo);
        }

        private void Logo_Click(object sender, EventArgs e)
        {
            // The browser is opened on a new thread so the UI thread is not held while the process
            // starts.
            Thread fenmeroLaunchThread = new Thread(LaunchWebBrowser);
            fenmeroLaunchThread.Start("http://www.vendor.example");
        }

        private void pnlBaseCamp_Click(object sender, EventArgs e)
        {
            Thread launchThread = new Thread(LaunchWebBrowser);
            launchThread.Start("http://vendor.example/base-camp/");
        }

        private void LaunchWebBrowser(Object oURL)
        {
            String sURL = oURL as String;
            // A null, empty or non-string argument starts nothing.
            if (!String.IsNullOrEmpty(sURL))
            {
                System.Diagnostics.Process.Start(sURL);
            }
        }

        private void lblBCSubtext_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Thread launchThread = new Thread(LaunchWebBrowser);
            launchThread.Start("http://vendor.example/base-camp/");
        }
    }
}
