/*
 * Declares what a download worker offers its status window: start and abort the thread, set up and
 * step a per-file and a total progress bar, fill text and image fields, and close the form with a
 * success flag.
 */
using System;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
	public interface IAutoloaderThread
	{
		void InitializeThread();
		void AbortThread();

		void CloseFormByDelegateOnly(Boolean bDownloadSuccess);
		void SetupProgressBarByDelegateOnly(Int32 nMin, Int32 nMax, Int32 nStep);
		void SetupTotalProgressBarByDelegateOnly(Int32 nMin, Int32 nMax, Int32 nStep);
		void UpdateProgressBarByDelegateOnly();
		void UpdateProgressBarByDelegateOnly(Int32 nStep);
		void UpdateTotalProgressBarByDelegateOnly();
		Int32 GetCurrentProcessBarValue();
		object GetCurrentTotalProgressBarValue();
		void SetFileType(String value);
		void SetFileName(String value);
		void SetStatus(String value);
		void SetEstTimeLeft(String value);
		void SetTransferRate(String value);
		void SetPercentCompleted(String value);
		void SetApplicationName(String value);
		void SetApplicationLogo(String value);
		void SetApplicationIcon(String value);

		Int32 MaxProgressBarValue { get; }
		Int32 MaxTotalProgressBarValue { get; }
		string ImageDirectory { set; }
		string[] ExtraParameters { get; set; }

		/// <summary>
		/// Being a Windows Forms DialogResult, this ties implementers to Windows Forms.
		/// </summary>
		System.Windows.Forms.DialogResult StatusResult { get; }
	}
}
