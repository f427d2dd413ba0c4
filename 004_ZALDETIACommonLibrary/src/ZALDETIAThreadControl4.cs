using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// User control that shows a status label, a progress bar and a Cancel button for background
    /// work. It implements IASIProgressCallback4 so the work can route its UI updates through
    /// Invoke.
    /// </summary>
    public class ZALDETIAThreadControl4 : System.Windows.Forms.UserControl, IASIProgressCallback4
    {
        #region Thread Callback Methods and References
        public delegate void AbortWorkHandler();
        public AbortWorkHandler OnAbortWork;

        #endregion

        #region Delegate definitions

        /// <summary>
        /// A delegate for InvokingMethods without parameters such as Show()
        /// </summary>
        public delegate void NoParameterDelegate();
        /// <summary>
        /// A delegate for SetMin and SetMax.
        /// </summary>
        /// <param name="value">The value to set.</param>
        public delegate void UpdateControlDelegateInt(int value);

        /// <summary>
        /// A delegate for SetLabelValue.
        /// </summary>
        /// <param name="value">The value to set.</param>
        public delegate void UpdateControlDelegateString(string value);

        /// <summary>
        /// A delegate for CancelButtonEnable.
        /// </summary>
        /// <param name="value">The value to set.</param>
        public delegate void UpdateControlDelegateBool(bool value);

        #endregion

        #region Interface Functions for IASIProgressCallbackGen.cs
        /// <summary>
        /// Forwards to Control.Invoke. It runs the delegate on the thread that owns this control's
        /// handle and blocks the caller until the delegate returns. It throws if the handle has not
        /// been created yet.
        /// </summary>
        object IASIProgressCallback4.Invoke(System.Delegate method)
        {
            return this.Invoke(method);
        }

        /// <summary>
        /// Records the calling thread under the instance lock.
        /// </summary>
        public virtual void InitializeByDelegateOnly()
        {
            // Gets a reference to the target thread (not needed for delegate).
            SetTargetThread(System.Threading.Thread.CurrentThread);
        }

        public virtual void TerminateByDelegateOnly()
        {
        }

        public virtual void CancelButtonEnable(bool Value)
        {
            btnCancel.Enabled = Value;
        }

        public virtual void SetMin(int min)
        {
 			progBarProgress.Minimum = min;
        }

        public virtual void SetMax(int max)
        {
            progBarProgress.Maximum = max;
        }

        /// <summary>
        /// Refresh repaints at once, so the new text shows even while the UI thread is busy with
        /// other work.
        /// </summary>
        public virtual void SetLabelValue(string value)
        {
            lblOutputText.Text = value;
            this.Refresh();
        }

        public virtual void SetCurrentValue(int value)
        {
            // this is really clunky so we don't error out if the value is outside the bounderies
            if (value < progBarProgress.Minimum || value > progBarProgress.Maximum)
                return;

            // Example: with Minimum 0 and Maximum 100, a value of 101 or -1 returns early and the
            // bar keeps its previous position.
            progBarProgress.Value = value;
        }

        #endregion

        #region Public Thread Based Methods
        /// <summary>
        /// Sets the Cancel flag, and signals the thread to evaluate the flag.
        /// </summary>
        public void IssueCancel()
        {
            // The flag is set before the abort callback runs, so a handler invoked from AbortWork
            // already sees Canceled as true.
            Canceled = true;

            AbortWork();
        }

        /// <summary>
        /// Finishes with normal termination, which doesn't utilize the delegate.
        /// </summary>
        public void TerminateWithoutDelegate()
        {

        }
        public void SetProgressBarStyleToMarquee()
        {
            // In marquee style the bar animates on its own and ignores Value, so SetCurrentValue
            // no longer shows progress.
            progBarProgress.Style = ProgressBarStyle.Marquee;
        }
        #endregion

        #region Constructor
        public ZALDETIAThreadControl4()
            : this("ZALDETIAThreadControl waiting for thread...")
        { }

        public ZALDETIAThreadControl4(string sMessage)
        {
            InitializeComponent();
            lblOutputText.Text = sMessage;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Locked on the instance because the worker thread reads this flag while the UI thread
        /// sets it.
        /// </summary>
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

        /// <summary>
        /// By default, the parent thread will abort and stop showing
        /// the progress box any exceptions encountered.  This return result
        /// will let the parent thread know that this class handles 
        /// exceptions and will not go looking for any.
        /// </summary>
        public virtual bool HandlesExceptions
        {
            // Always false here. A subclass overrides this to report that it handles exceptions
            // itself.
            get
            {
                return false;
            }
        }
        #endregion

        #region Private Methods
        private void SetTargetThread(Thread target)
        {
            lock (this)
            {
                m_oTargetThread = target;
            }
        }

        /// <summary>
        /// OnAbortWork is a public field. When no handler is assigned, cancelling only sets the
        /// Canceled flag.
        /// </summary>
        private void AbortWork()
        {
            if (OnAbortWork != null)
                OnAbortWork();
        }

        #endregion

        #region Event Handlers
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            IssueCancel();
        }

        /// <summary>
        /// Marks the control as loaded. UICreated reports this flag.
        /// </summary>
        private void ZALDETIAThreadControl4_Load(object sender, System.EventArgs e)
        {
            m_bUICreated = true;
        }
        #endregion

        #region AbortWorkWithOptionalMessage
        /// <summary>
        /// Calls AbortWork() while also presenting the user with an 
        /// error message if the Message argument is non-null.
        /// </summary>
        /// <param name="Message"></param>
        public void AbortWorkWithOptionalMessage(string Message)
        {
            // Only null skips the dialog; an empty string still shows it. ShowDialog blocks until
            // the user closes the box, so AbortWork runs only afterwards.
            if (Message != null)
            {
                ZALDETIAMessageBox oMsg = new ZALDETIAMessageBox(Message, "Problem Downloading Quote", MessageBoxButtons.OK);
                oMsg.ShowDialog();
            }

            AbortWork();
        }
        #endregion

        #region Windows Forms Designer generated code

        #region Dispose(bool disposing)
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblOutputText;
        protected System.Windows.Forms.ProgressBar progBarProgress;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlZALDETIAThreadControl4;

        #region InitializeComponent()
        /// <summary>
        /// Required method for Win Forms support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAThreadControl4));
            this.lblOutputText = new System.Windows.Forms.Label();
            this.progBarProgress = new System.Windows.Forms.ProgressBar();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlZALDETIAThreadControl4 = new System.Windows.Forms.Panel();
            this.pnlZALDETIAThreadControl4.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblOutputText
            // 
            resources.ApplyResources(this.lblOutputText, "lblOutputText");
            this.lblOutputText.Name = "lblOutputText";
            // 
            // progBarProgress
            // 
            resources.ApplyResources(this.progBarProgress, "progBarProgress");
            this.progBarProgress.Name = "progBarProgress";
            this.progBarProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlZALDETIAThreadControl4
            // 
            this.pnlZALDETIAThreadControl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pnlZALDETIAThreadControl4.Controls.Add(this.progBarProgress);
            this.pnlZALDETIAThreadControl4.Controls.Add(this.btnCancel);
            this.pnlZALDETIAThreadControl4.Controls.Add(this.lblOutputText);
            resources.ApplyResources(this.pnlZALDETIAThreadControl4, "pnlZALDETIAThreadControl4");
            this.pnlZALDETIAThreadControl4.Name = "pnlZALDETIAThreadControl4";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlZALDETIAThreadControl4);
            this.Name = "ZALDETIAThreadControl4";
            this.Load += new System.EventHandler(this.ZALDETIAThreadControl4_Load);
            this.pnlZALDETIAThreadControl4.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
        #endregion

        #region Private Member Variables
        private Thread m_oTargetThread;
        private bool m_bCanceling;
        private bool m_bUICreated;
        #endregion
    }
}
