/*
 * Runs a caller-supplied action on a thread-pool task behind a modal dialog, which shows status
 * messages in a read-only text box and offers Cancel, OK, Retry and Skip buttons. The caller sets
 * the work with Initialize, and any Initialize* options, before showing the form; showing the form
 * starts the work, and Retry starts it again with IsRetry set. A non-null CancellationTokenSource
 * is the in-progress flag. It is created on the UI thread when work starts and is cleared in
 * OnWorkComplete, which is marshalled back to the UI thread. Setting DialogResult closes the form:
 * Cancel after a cancel or skip request, OK otherwise.
 */
using ZALDETIA.CommonLibrary.UI;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The 6th version of ZALDETIAThreadBox uses the Task Parallel Library (TPL) instead of
    /// System.Threading.Thread, as well as uses a System.Windows.Form instead of Panel.
    /// </summary>
    public class ZALDETIAThreadBox6 : Form
    {
        /// <summary>
        /// Passed to the work action on the background thread. The action reports through
        /// AppendStatusMessage, can watch CancellationToken, and may set EnableRetryButton, which
        /// is read back only if the action returns without throwing.
        /// </summary>
        public class WorkArgs
        {
            public Action<string> AppendStatusMessage { get; private set; }
            public CancellationToken CancellationToken { get; private set; }
            public object OtherArgs;
            public bool SupportsRetries { get; private set; }
            public bool EnableRetryButton { get; set; }
            public bool IsRetry { get; private set; }

            internal WorkArgs( Action<string> appendStatusMessage, CancellationToken cancellationToken, object otherArgs, bool supportsRetries, bool isRetry )
            {
                AppendStatusMessage = appendStatusMessage;
                CancellationToken = cancellationToken;
                OtherArgs = otherArgs;
                SupportsRetries = supportsRetries;
                IsRetry = isRetry;
                EnableRetryButton = false;
            }
        }

        private Action<WorkArgs> _doWork;
        private object _otherArgs;
        private bool _closeWhenDone;
        /// <summary>
        /// Set by a cancel or skip request; it turns an expected OperationCanceledException into a
        /// quiet finish and makes the dialog result Cancel.
        /// </summary>
        private bool _canceling;
        private CancellationTokenSource _cancellationTokenSource;
        private bool _supportsRetries;
        private bool _isRetry;
        /// <summary>
        /// Copied from WorkArgs only after a normal return and reset before each run. Example: with
        /// retries supported, an action that sets EnableRetryButton and returns gets Retry enabled;
        /// if it sets the flag and then throws, Retry stays disabled.
        /// </summary>
        private bool _enableRetryButton;
        private bool _allowCancelAfterFinish;

        /// <summary>
        /// This and Exception are cleared by Initialize and by each new run, so they describe only
        /// the latest run.
        /// </summary>
        public bool Skipped { get; private set; }

        public Exception Exception { get; private set; }

        public ZALDETIAThreadBox6()
        {
            InitializeComponent();
        }

        public void Initialize(Action<WorkArgs> doWork, object otherArgs)
        {
            Initialize(Icon, Text, doWork, otherArgs);
        }

        public void Initialize(Icon titleBarIcon, string titleBarText, Action<WorkArgs> doWork, object otherArgs)
        {
            ThrowIfInitializingWhileInProgress();

            Icon = titleBarIcon;
            Text = titleBarText;
            _doWork = doWork;
            _otherArgs = otherArgs;

            ResetStatusBetweenRuns();
        }

        public void InitializeRetries(bool supportRetries, string retryButtonLabel)
        {
            ThrowIfInitializingWhileInProgress();

            _supportsRetries = supportRetries;
            if (!string.IsNullOrEmpty(retryButtonLabel))
            {
                buttonRetry.Text = retryButtonLabel;
            }
            // Even when visible, Retry is enabled after a run only if the work action set
            // EnableRetryButton.
            buttonRetry.Visible = supportRetries;
        }

        public void InitializeSkipButton(bool supportSkip, string skipButtonLabel)
        {
            ThrowIfInitializingWhileInProgress();

            if (!string.IsNullOrEmpty(skipButtonLabel))
            {
                buttonSkip.Text = skipButtonLabel;
            }
            buttonSkip.Visible = supportSkip;
        }

        public void InitializeOkButton(string okButtonLabel)
        {
            ThrowIfInitializingWhileInProgress();

            if (!string.IsNullOrEmpty(okButtonLabel))
            {
                buttonOk.Text = okButtonLabel;
            }
        }

        public void InitializeCancelButton(string cancelButtonLabel, bool allowCancelAfterFinish)
        {
            ThrowIfInitializingWhileInProgress();

            if (!string.IsNullOrEmpty(cancelButtonLabel))
            {
                buttonCancel.Text = cancelButtonLabel;
            }
            _allowCancelAfterFinish = allowCancelAfterFinish;
        }

        private void ThrowIfInitializingWhileInProgress()
        {
            if (IsInProgress())
            {
                throw new InvalidOperationException("Cannot initialize when in progress.");
            }
        }

        /// <summary>
        /// Showing the form starts the first run; if Initialize was not called first, the run has
        /// no work and finishes at once.
        /// </summary>
        private void ZALDETIAThreadBox6_Shown(object sender, EventArgs e)
        {
            OnStartWork(false);
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            OnCancelRequested();
        }

        private void buttonOk_Click(object sender, EventArgs e)
        {
            SetDiaglogResult();
        }

        private void buttonRetry_Click(object sender, EventArgs e)
        {
            OnStartWork(true);
        }

        private void buttonSkip_Click(object sender, EventArgs e)
        {
            Skipped = true;
            OnCancelRequested();
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            // If still in progress, cancel but don't close just yet.
            // The cancellation token might not be honored.
            // When we detect the asynchronous work is done, then close.
            if (IsInProgress())
            {
                OnCancelRequested();
                e.Cancel = true;
            }

            base.OnClosing(e);
        }

        private bool IsInProgress()
        {
            return _cancellationTokenSource != null;
        }

        private void OnStartWork(bool isRetry)
        {
            if (IsInProgress())
            {
                throw new InvalidOperationException("Cannot start while in progress.");
            }

            // The reset clears _isRetry, so the retry flag has to be stored after it.
            ResetStatusBetweenRuns();
            _isRetry = isRetry;

            // Created before the task starts, so IsInProgress is already true if another start or
            // an Initialize* call comes in.
            _cancellationTokenSource = new CancellationTokenSource();

            buttonOk.Enabled = false;
            buttonRetry.Enabled = false;
            buttonCancel.Enabled = true;
            buttonSkip.Enabled = true;

            System.Threading.Tasks.Task.Run(new Action(BackgroundRoutine));
        }

        private void BackgroundRoutine()
        {
            try
            {
                if (_doWork != null)
                {
                    // Built here from this run's token and settings; a null work action goes
                    // straight on to OnWorkComplete.
                    var workArgs = new WorkArgs(OnStatusMessage, _cancellationTokenSource.Token, _otherArgs, _supportsRetries, _isRetry);
                    _doWork(workArgs);
                    _enableRetryButton = workArgs.EnableRetryButton;
                }
            }
            catch (OperationCanceledException exception)
            {
                // Gracefully handle these because we expect
                // this exception while waiting for
                // a task to honor the cancellation token.
                if (!_canceling)
                {
                    Exception = exception;
                    OnStatusMessage(exception.ToString());
                }
            }
            catch (Exception exception)
            {
                Exception = exception;
                OnStatusMessage(exception.ToString());
            }

            // Reached after success, cancellation or a caught failure, so the buttons are restored
            // and any pending close takes place.
            OnWorkComplete();
        }

        private void OnCancelRequested()
        {
            buttonCancel.Enabled = false;
            buttonSkip.Enabled = false;

            // Set before the token is cancelled, so the worker's OperationCanceledException is
            // already treated as expected.
            _canceling = true;

            if (IsInProgress())
            {
                _cancellationTokenSource.Cancel();
                _closeWhenDone = true;
                OnStatusMessage(Strings.CancelationRequestedWaitingForTask);
            }
            else
            {
                // With no run active, the request closes the dialog with a Cancel result; this is
                // how Cancel acts after a finished run, when _allowCancelAfterFinish has left it
                // enabled.
                SetDiaglogResult();
            }
        }

        private void OnWorkComplete()
        {
            if (InvokeRequired)
            {
                // Invoke blocks the worker until the UI thread has cleared the token source and
                // reset the buttons.
                Invoke( new Action(OnWorkComplete) );
                return;
            }

            _cancellationTokenSource.Dispose();
            _cancellationTokenSource = null;

            // Cancel stays enabled after a finish only when InitializeCancelButton allowed it; OK
            // is enabled once the work ends.
            buttonCancel.Enabled = _allowCancelAfterFinish;
            buttonSkip.Enabled = false;
            buttonOk.Enabled = true;
            buttonRetry.Enabled = _supportsRetries && _enableRetryButton;

            // True when cancel, skip or closing was requested during the run; the close waits
            // until now because the action may ignore the token.
            if (_closeWhenDone)
            {
                SetDiaglogResult();
            }
        }

        private void SetDiaglogResult()
        {
            // _canceling selects Cancel after a cancel or skip request, so pressing OK after a
            // normal run gives OK.
            DialogResult = _canceling ? DialogResult.Cancel : DialogResult.OK;
        }

        private void OnStatusMessage(string message)
        {
            if (InvokeRequired)
            {
                // BeginInvoke posts the message without blocking the worker, and messages are
                // appended in the order they were posted.
                BeginInvoke(new Action(() =>
                {
                    OnStatusMessage(message);
                }));
                return;
            }

            textBoxStatus.AppendText(message + Environment.NewLine);
        }

        private void ResetStatusBetweenRuns()
        {
            _closeWhenDone = false;
            _canceling = false;
            Exception = null;
            _isRetry = false;
            _enableRetryButton = false;
            Skipped = false;
        }

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanelBottomButtons;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOk;
        private System.Windows.Forms.RichTextBox textBoxStatus;
        private System.Windows.Forms.Button buttonRetry;
        private System.Windows.Forms.Button buttonSkip;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAThreadBox6));
            this.flowLayoutPanelBottomButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.buttonRetry = new System.Windows.Forms.Button();
            this.textBoxStatus = new System.Windows.Forms.RichTextBox();
            this.buttonSkip = new System.Windows.Forms.Button();
            this.flowLayoutPanelBottomButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // flowLayoutPanelBottomButtons
            // 
            resources.ApplyResources(this.flowLayoutPanelBottomButtons, "flowLayoutPanelBottomButtons");
            this.flowLayoutPanelBottomButtons.Controls.Add(this.buttonCancel);
            this.flowLayoutPanelBottomButtons.Controls.Add(this.buttonOk);
            this.flowLayoutPanelBottomButtons.Controls.Add(this.buttonRetry);
            this.flowLayoutPanelBottomButtons.Controls.Add(this.buttonSkip);
            this.flowLayoutPanelBottomButtons.Name = "flowLayoutPanelBottomButtons";
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonOk
            // 
            resources.ApplyResources(this.buttonOk, "buttonOk");
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // buttonRetry
            // 
            resources.ApplyResources(this.buttonRetry, "buttonRetry");
            this.buttonRetry.Name = "buttonRetry";
            this.buttonRetry.UseVisualStyleBackColor = true;
            this.buttonRetry.Click += new System.EventHandler(this.buttonRetry_Click);
            // 
            // textBoxStatus
            // 
            resources.ApplyResources(this.textBoxStatus, "textBoxStatus");
            this.textBoxStatus.Name = "textBoxStatus";
            this.textBoxStatus.ReadOnly = true;
            // 
            // buttonSkip
            // 
            resources.ApplyResources(this.buttonSkip, "buttonSkip");
            this.buttonSkip.Name = "buttonSkip";
            this.buttonSkip.UseVisualStyleBackColor = true;
            this.buttonSkip.Click += new System.EventHandler(this.buttonSkip_Click);
            // 
            // ZALDETIAThreadBox6
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.textBoxStatus);
            this.Controls.Add(this.flowLayoutPanelBottomButtons);
            this.Name = "ZALDETIAThreadBox6";
            this.Shown += new System.EventHandler(this.ZALDETIAThreadBox6_Shown);
            this.flowLayoutPanelBottomButtons.ResumeLayout(false);
            this.flowLayoutPanelBottomButtons.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
