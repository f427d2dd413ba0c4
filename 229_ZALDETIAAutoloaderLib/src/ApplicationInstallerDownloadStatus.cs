/*
 * A progress dialog that a worker thread drives through RunDelegateOnThreadedUI, which runs a
 * delegate on the form's UI thread with Invoke only after Load has set UICreated and before
 * Canceled is set. The Cancel button and closing the form both go through AbortWork, which sets
 * Canceled, so later delegate calls return null without touching the form. TerminateByDelegateOnly
 * closes the dialog with OK unless closing has already begun. All flags are guarded by one static
 * lock shared by every instance.
 */
using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
	public partial class ApplicationInstallerDownloadStatus : System.Windows.Forms.Form
	{
		public ApplicationInstallerDownloadStatus()
		{
			this.InitializeComponent();
		}

		private Thread targetThread = null;
		/// <summary>
		/// Static, so every open dialog contends on this one lock.
		/// </summary>
		private static Object m_oLocker = "locker";

		protected override void OnClosing(CancelEventArgs e)
		{
			// Cleared first so a later TerminateByDelegateOnly does not set DialogResult on a form
			// that is already closing.
			this.requiresClose = false;
			lock (m_oLocker)
			{
				// Skips a second AbortWork when the Cancel button already ran it.
				if (!this.aborting)
				{
					this.AbortWork();
				}
			}
			base.OnClosing(e);
		}


		#region "Delegates"
		// This avoids using a closure which in 1.1 is sort of annoying.
		public delegate void NoParameterDelegate();
		public delegate void UpdateControlDelegateBool(bool Value);
		public delegate void UpdateControlDelegateInt(int Value);
		public delegate void UpdateControlDelegateString(string Value);
		#endregion



		public void InitializeByDelegateOnly()
		{
			SetTargetThread(Thread.CurrentThread);
		}

		public void TerminateByDelegateOnly()
		{
			// Stays true unless OnClosing has run, so OK is set only on a form still open.
			if (requiresClose)
			{
				DialogResult = DialogResult.OK;
			}
		}

		public void CancelButtonEnable(Boolean Value)
		{
			this.btnCancel.Enabled = Value;
		}

		public void SetMin(int Min)
		{
			this.progressBarDownload.Minimum = Min;
		}

		public void SetMax(int Max)
		{
			this.progressBarDownload.Maximum = Max;
		}

		public void SetLabelValue(string Value)
		{
			this.lblDownloading.Text = Value;
			this.Refresh();
		}

		public void SetCurrentValue(int Value)
		{
			// Out-of-range values are ignored rather than thrown: with Minimum 0 and Maximum 100,
			// a value of 150 leaves the bar unchanged.
			if (Value >= this.progressBarDownload.Minimum && Value <= this.progressBarDownload.Maximum)
			{
				this.progressBarDownload.Value = Value;
			}
		}

		public bool Canceled
		{
			get
			{
				lock (m_oLocker)
				{
					return m_bCanceling;
				}
			}
			set
			{
				lock (m_oLocker)
				{
					m_bCanceling = value;
				}
			}
		}

		public bool UICreated
		{
			get
			{
				lock (m_oLocker)
				{
					return m_bUICreated;
				}
			}
			set
			{
				lock (m_oLocker)
				{
					m_bUICreated = value;
				}
			}
		}

		private bool m_bCanceling;
		private bool m_bUICreated;
		private void SetTargetThread(Thread target)
		{
			lock (m_oLocker)
			{
				targetThread = target;
			}
		}

		private bool aborting = false;
		private void AbortWork()
		{
			this.aborting = true;
			this.Canceled = true;
		}

		private bool requiresClose = true;
		/// <summary>
		/// Calls the Tread targeted function if the UI hasn't been cancelled nor closed
		/// </summary>
		public static object RunDelegateOnThreadedUI(ApplicationInstallerDownloadStatus threadedDialog, System.Delegate inputDelegate, object[] options)
		{
			if (threadedDialog.UICreated && !threadedDialog.Canceled)
			{
				// A null array calls Invoke with no arguments, which only fits a delegate taking
				// none.
				if (options != null)
				{
					// Invoke blocks the calling worker until the delegate has run on the UI
					// thread.
					return threadedDialog.Invoke(inputDelegate, options);
				}
				else
				{
					return threadedDialog.Invoke(inputDelegate);
				}
			}
			return null;
		}

		public static object RunDelegateOnThreadedUI(ApplicationInstallerDownloadStatus threadedDialog, System.Delegate inputDelegate, object option)
		{
			if (threadedDialog.UICreated && !threadedDialog.Canceled)
			{
				// Wraps the single value so a one-argument delegate gets it as its only parameter.
				object[] options = new object[] { option };
				return threadedDialog.Invoke(inputDelegate, options);
			}
			else
			{
				return null;
			}
		}

		private void DotNetUpdateStatus_Load(object sender, EventArgs e)
		{
			this.UICreated = true;
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			// AbortWork sets Canceled, which stops further delegate runs, and DialogResult Cancel
			// closes the modal dialog.
			this.AbortWork();
			DialogResult = DialogResult.Cancel;
		}
	}

}
