using System;
using System.Drawing;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Status dialog that shows the progress of an update download.
	/// </summary>
	public class DotNetUpdateStatus : System.Windows.Forms.Form
	{
		// Delegates that are used to update the progress indicator
		public delegate void NoParameterDelegate();
		public delegate void UpdateControlDelegateBool(bool Value);
		public delegate void UpdateControlDelegateInt(int Value);
		public delegate void UpdateControlDelegateString(string Value);

		// The thread that will do the work
		private Thread targetThread;
		// Indicates whether the app is aborting or not
		private bool aborting;

		private bool m_bCanceling;	// indicates if process is being canceled or not
		private bool m_bUICreated;	// indicates when the UI has been created

		// object used for locking
		private static object m_oLocker = "locker";

		/// <summary>
		/// Constructor.  Sets up the UI.
		/// </summary>
		public DotNetUpdateStatus(string version)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			labelDownloading.Text = labelDownloading.Text.Replace("[Replace]", version);
		}

		/// <summary>
		/// Handles the form's closing events.  Marks the dialog as closed and aborting.
		/// </summary>
		/// <param name="e">event arguments</param>
		protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
		{
			requiresClose = false;

			lock(m_oLocker)
			{
				if (!this.aborting)
				{
					AbortWork();
				}
			}

			base.OnClosing (e);
		}

		/// <summary>
		/// Used to tell the status dialog about the thread it will be communicating with.
		/// This thread is used to allow the dialog process messages as well as to know the state
		/// of the thread that is being aborted.
		/// </summary>
		/// <param name="target"></param>
		private void SetTargetThread(Thread target)
		{
			lock(m_oLocker)
			{
				this.targetThread = target;
			}
		}

		/// <summary>
		/// Sets a flag to indicate this dialog is aborting, and marks it canceled so no further
		/// delegate is run on it.
		/// </summary>
		private void AbortWork()
		{
			this.aborting = true;
			Canceled = true;
		}

		/// <summary>
		/// Executes the given delegate on the UI thread.
		/// </summary>
		/// <param name="threadedDialog">Dialog which is to be inovked on its UI thread</param>
		/// <param name="inputDelegate">Delegate function to be run</param>
		/// <param name="options">An arry of arbitrary objects to give to the 
		///		delegate as parameters</param>
		/// <returns>The result of the call to dialog.Invoke().  There is no guarantee
		///		on the type or value of the object returned.</returns>
		public static object RunDelegateOnThreadedUI(DotNetUpdateStatus threadedDialog, 
													        Delegate inputDelegate,
													        object[] options)
		{
			// make sure the UI has been created first before invoking other objects
			if (threadedDialog.UICreated && !threadedDialog.Canceled)
			{
				if (options != null)
				{
					return threadedDialog.Invoke(inputDelegate, options);
				}
				else
				{
					return threadedDialog.Invoke(inputDelegate);
				}
			}

			return null;
		}

		/// <summary>
		/// Executes the given delegate on the UI thread.
		/// </summary>
		/// <param name="threadedDialog">Dialog which is to be inovked on its UI thread</param>
		/// <param name="inputDelegate">Delegate function to be run</param>
		/// <param name="options">An object to give to the 
		///		delegate as a parameter</param>
		/// <returns>The result of the call to dialog.Invoke().  There is no guarantee
		///		on the type or value of the object returned.</returns>
		public static object RunDelegateOnThreadedUI(DotNetUpdateStatus threadedDialog, 
													        Delegate inputDelegate,
													        object option)
		{
			// Make sure the UI has been created first before invoking other objects
			if (threadedDialog.UICreated && !threadedDialog.Canceled)
			{
				// option needs to be added to an object array since this is how we pass a variable
				object[] oOptions = {option};

				return threadedDialog.Invoke(inputDelegate, oOptions);
			}

			return null;
		}

		/// <summary>
		///		Initialize by delegate only. There is no UI creation when this is
		///		called, so only the delegate is call will work (i.e. no send or post).
		///		
		///		You don't have to do any checking to see if the UI is ready, as the threaded
		///		calling method will wait until the UI is ready before
		///		calling this method.
		/// </summary>
		public void InitializeByDelegateOnly()
		{
			// tell the dialog about the thread that will be doing work
			SetTargetThread(Thread.CurrentThread);
		}

		/// <summary>
		/// This method closes the dialog if it hasn't already been closed.
		/// </summary>
		public void TerminateByDelegateOnly()
		{
			// Close the window only once
			if (requiresClose)
			{
				// Close the window
				DialogResult = DialogResult.OK;
			}
		}		

		/// <summary>
		/// Event handler that is called when the dialog is finished loading.  This UI can
		/// handle messages, so at this point creation of the UI is complete.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void DotNetUpdateStatus_Load(object sender, System.EventArgs e)
		{
			// Indicate that the UI has been created.
			this.UICreated = true;
		}

		#region Public Properties

		/// <summary>
		/// This property determines if the operation has been canceled.
		/// </summary>
		public bool Canceled
		{
			get 
			{ 
				lock(m_oLocker)
				{
					return m_bCanceling; 
				}
			}
			set
			{
				lock(m_oLocker)
				{
					m_bCanceling = value;
				}
			}
		}

		/// <summary>
		/// This property determines if all UI components have been created
		/// </summary>
		public bool UICreated
		{
			get { 
				lock(m_oLocker)
				{
					return m_bUICreated; 
				}
			}
			set 
			{
				lock(m_oLocker)
				{
					m_bUICreated = value;
				}
			}
		}

		#endregion // Public Properties

		/// <summary>
		/// UI event handler for the cancel button.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			AbortWork();
			DialogResult = DialogResult.Cancel;
		}

        public void CancelButtonEnable(bool Value)
        {
            this.buttonCancel.Enabled = Value;
        }
        /// <summary>
        /// Set the mimimum value of the progressbar
        /// </summary>
        /// <param name="Min"></param>
        public void SetMin(int Min)
        {
            this.progressBarDownload.Minimum = Min;
        }

        /// <summary>
        /// Set the maximum value of the progressbar
        /// </summary>
        /// <param name="Max"></param>
        public void SetMax(int Max)
        {
            this.progressBarDownload.Maximum = Max;
        }

        /// <summary>
        /// Set the lbl to this value
        /// </summary>
        /// <param name="Value"></param>
        public void SetLabelValue(string Value)
        {
            labelDownloading.Text = Value;
            this.Refresh();
        }
        /// <summary>
        /// Set the value of the progressbar here
        /// </summary>
        /// <param name="Value"></param>
        public void SetCurrentValue(int Value)
        {
            if (Value >= this.progressBarDownload.Minimum && Value <= this.progressBarDownload.Maximum)
            {
                this.progressBarDownload.Value = Value;
            }
        }

        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DotNetUpdateStatus));
			this.panel1 = new System.Windows.Forms.Panel();
			this.labelDownloading = new System.Windows.Forms.Label();
			this.panel2 = new System.Windows.Forms.Panel();
			this.progressBarDownload = new System.Windows.Forms.ProgressBar();
			this.panel3 = new System.Windows.Forms.Panel();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.panel1.SuspendLayout();
			this.panel2.SuspendLayout();
			this.panel3.SuspendLayout();
			this.SuspendLayout();
			this.panel1.Controls.Add(this.labelDownloading);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			resources.ApplyResources(this.labelDownloading, "labelDownloading");
			this.labelDownloading.Name = "labelDownloading";
			this.panel2.Controls.Add(this.progressBarDownload);
			resources.ApplyResources(this.panel2, "panel2");
			this.panel2.Name = "panel2";
			resources.ApplyResources(this.progressBarDownload, "progressBarDownload");
			this.progressBarDownload.Name = "progressBarDownload";
			this.panel3.Controls.Add(this.buttonCancel);
			resources.ApplyResources(this.panel3, "panel3");
			this.panel3.Name = "panel3";
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panel3);
			this.Controls.Add(this.panel2);
			this.Controls.Add(this.panel1);
			this.Name = "DotNetUpdateStatus";
			this.Load += new System.EventHandler(this.DotNetUpdateStatus_Load);
			this.panel1.ResumeLayout(false);
			this.panel1.PerformLayout();
			this.panel2.ResumeLayout(false);
			this.panel3.ResumeLayout(false);
			this.panel3.PerformLayout();
			this.ResumeLayout(false);
		}
		#endregion

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Label labelDownloading;
		private System.Windows.Forms.Panel panel2;
		private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.ProgressBar progressBarDownload;
		private System.Windows.Forms.Button buttonCancel;
        private bool requiresClose = true;
    }

    #region Shared Functions
    public class BaseCampSharedFunctions
    {

        public static void SetFileSecurity(string FilePath)
        {
            // Windows access rules: a Unix file keeps its own permissions.
            if (Environment.OSVersion.Platform == PlatformID.Unix) return;
            System.Security.Principal.SecurityIdentifier usersSID =
                new System.Security.Principal.SecurityIdentifier(
                    System.Security.Principal.WellKnownSidType.BuiltinUsersSid, null);
            System.Security.AccessControl.FileSecurity fileSecurity =
                System.IO.File.GetAccessControl(FilePath);
            fileSecurity.AddAccessRule(new System.Security.AccessControl.FileSystemAccessRule(usersSID,
                System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow));
            System.IO.File.SetAccessControl(FilePath, fileSecurity);
        }
        public static void SetDirSecurity(string DirPath)
        {
            System.Security.Principal.SecurityIdentifier usersSID =
                new System.Security.Principal.SecurityIdentifier(
                    System.Security.Principal.WellKnownSidType.BuiltinUsersSid, null);
            System.Security.AccessControl.DirectorySecurity dirSecurity =
                System.IO.Directory.GetAccessControl(DirPath);
            dirSecurity.AddAccessRule(new System.Security.AccessControl.FileSystemAccessRule(usersSID,
                System.Security.AccessControl.FileSystemRights.FullControl, System.Security.AccessControl.AccessControlType.Allow));
            System.IO.Directory.SetAccessControl(DirPath, dirSecurity);
        }
    }
    #endregion

}
