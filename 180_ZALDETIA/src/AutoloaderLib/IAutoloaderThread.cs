/*
 * Declares what a progress-window thread must expose to helper classes. This covers starting and
 * aborting the thread, closing the window with a success flag, and driving two progress bars, a
 * main bar and a total bar. Each bar is set up with a minimum, maximum and step, then advanced by
 * that step or by a given amount, and string setters fill the window's text fields.
 */
using System.Windows.Forms;
using System.Net.NetworkInformation;
using System.Security.Cryptography;

namespace ZALDETIA.AutoloaderLib
{
    public interface IAutoloaderThread
    {
        #region Public Functions/Subs for Helper classes
        void InitializeThread();
        void AbortThread();
        void CloseFormByDelegateOnly(bool bDownloadSuccess);
        void SetupProgressBarByDelegateOnly(int nMin, int nMax, int nStep);
        void SetupTotalProgressBarByDelegateOnly(int nMin, int nMax, int nStep);
        void UpdateProgressBarByDelegateOnly();
        void UpdateProgressBarByDelegateOnly(int nStep);
        void UpdateTotalProgressBarByDelegateOnly();
        int GetCurrentProcessBarValue();
        /// <summary>
        /// Returns object rather than int, unlike GetCurrentProcessBarValue, so callers must cast
        /// the total bar's value.
        /// </summary>
        object GetCurrentTotalProgressBarValue();
        void SetFileType(string value);
        void SetFileName(string value);
        void SetStatus(string value);
        void SetEstTimeLeft(string value);
        void SetTransferRate(string value);
        void SetPercentCompleted(string value);
        void SetApplicationName(string value);
        void SetApplicationLogo(string value);
        void SetApplicationIcon(string value);
        #endregion

        #region Public Properties
        int MaxProgressBarValue { get; }
        int MaxTotalProgressBarValue { get; }
        string ImageDirectory { set; }
        string[] ExtraParameters { get; set; }
        DialogResult StatusResult {get;}
        #endregion
    }

}
