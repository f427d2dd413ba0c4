/*
 * A worker thread reports progress through the IASIProgressCallback methods. Each public method
 * forwards the report to a matching Do method that changes the controls on the form's own thread.
 * Initialize records the calling thread as the one to abort and blocks until OnLoad signals
 * initEvent, so the form must be shown on its UI thread for that call to return. The aborting and
 * requiresClose flags tell a close requested through Destroy apart from one started by the user.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Threading;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Progress dialog driven from a worker thread. Every public call goes through Invoke, so the
	/// caller waits until the UI thread has applied the change. Closing the dialog other than through
	/// Destroy aborts the thread that called Initialize, if it is still alive.
	/// </summary>
	public class ZALDETIAProgressBox : Form, IASIProgressCallback
	{
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.Label label;
		private System.Windows.Forms.ListBox listBox1;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Set by DoDestroy before Close, so that OnClosing sees a requested close and does not
		/// abort the worker.
		/// </summary>
		private bool aborting;
        private System.Threading.Thread targetThread = null;
        /// <summary>
        /// Manual-reset, so once OnLoad sets it every later Initialize passes straight through.
        /// </summary>
        ManualResetEvent initEvent = new ManualResetEvent(false);
        /// <summary>
        /// Cleared when closing begins, so that a Destroy arriving afterwards does not Invoke on a
        /// closing form.
        /// </summary>
        bool requiresClose = true;
        private System.Windows.Forms.ProgressBar progressBar1;

        public ZALDETIAProgressBox()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            this.label.Text = "Some Text";
        }

        #region Thread and Progress Control Management
        /// <summary>
        /// After the form has loaded, the bar is reset to minimum and the control box is
        /// re-enabled.
        /// </summary>
        public void Initialize(int minimum, int maximum)
        {
            SetTargetThread(Thread.CurrentThread);
            this.initEvent.WaitOne();
            this.Invoke(new DelegateBegin(this.DoInitialize), new object[] { minimum, maximum });
        }

        public void SetText(String text)
        {
            this.Invoke(new DelegateSetText(this.DoSetText), new object[] { text });
        }

        public void Increment(int val)
        {
            this.Invoke(new DelegateIncrement(this.DoIncrement), new object[] { val });
        }

        public void StepTo(int val)
        {
            this.Invoke(new DelegateStepTo(this.DoStepTo), new object[] { val });
        }
        
        public void Destroy()
        {
            if (this.requiresClose)
            {
                this.Invoke(new MethodInvoker(this.DoDestroy));
            }
        }

        private void DoSetText(String text)
        {
            // Each message is appended to the list instead of replacing the previous one.
            this.listBox1.Items.Add(text);
        }

        private void DoIncrement(int val)
        {
            this.progressBar1.Increment(val);
        }

        private void DoStepTo(int val)
        {
            this.progressBar1.Value = val;
        }

        private void DoInitialize(int minimum, int maximum)
        {
            // OnLoad hides the control box and this re-enables it, so the user can close the
            // dialog only once Initialize has run.
            this.ControlBox = true;
            this.progressBar1.Minimum = minimum;
            this.progressBar1.Maximum = maximum;
            this.progressBar1.Value = minimum;
        }

        private void DoDestroy()
        {
            this.aborting = true;
            this.Close();
        }

        private void SetTargetThread(Thread target)
        {
            lock (this)
            {
                this.targetThread = target;
            }
        }

        private void AbortWork()
        {
            /* Synchronization point */
            this.aborting = true;
            if (this.targetThread != null)
            {
                if (this.targetThread.IsAlive)
                {
                    this.targetThread.Abort();
                }
            }
        }
        #endregion

		protected override void OnLoad(EventArgs e) 
		{
			base.OnLoad(e);
			this.ControlBox = false;
			this.initEvent.Set();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
		{
            this.requiresClose = false;
            // Takes the same lock as SetTargetThread so that targetThread and aborting are read
            // consistently.
            lock (this)
            {
                if (!this.aborting)
                {
                    this.AbortWork();
                }
            }
		
			base.OnClosing(e);
		}

        public delegate void DelegateBegin(int minimum, int maximum);
        public delegate void DelegateSetText(String text);
        public delegate void DelegateIncrement(int val);
        public delegate void DelegateStepTo(int val);

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIAProgressBox));
            this.label = new System.Windows.Forms.Label();
            this.cancelButton = new System.Windows.Forms.Button();
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.progressBar1 = new System.Windows.Forms.ProgressBar();
            this.SuspendLayout();
            // 
            // label
            // 
            resources.ApplyResources(this.label, "label");
            this.label.Name = "label";
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Name = "cancelButton";
            // 
            // listBox1
            // 
            resources.ApplyResources(this.listBox1, "listBox1");
            this.listBox1.Name = "listBox1";
            // 
            // progressBar1
            // 
            resources.ApplyResources(this.progressBar1, "progressBar1");
            this.progressBar1.Name = "progressBar1";
            // 
            // ZALDETIAProgressBox
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.listBox1);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.label);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ZALDETIAProgressBox";
            this.ResumeLayout(false);

        }
        #endregion
    }
}
