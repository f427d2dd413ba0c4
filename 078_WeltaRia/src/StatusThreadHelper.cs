/*
 * Shows an always-on-top "loading quote" progress dialog on its own UI thread while the caller's
 * thread keeps working. The constructor starts that thread, which builds the dialog, sets its
 * label and runs a message loop until the dialog closes. Each callback member checks that the
 * dialog exists and is not disposed, waits for its window handle, and then re-invokes itself on
 * the dialog thread so the call reaches the dialog only there. The dialog field is assigned on the
 * dialog thread, so a call made before that assignment finds it null and returns without effect.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using System;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace WeltaRia
{
    /// <summary>
    /// Implements IASIProgressCallback4 by forwarding each member to the dialog. A missing or
    /// disposed dialog turns each setter into a no-op and each property into a fixed default.
    /// </summary>
    public class StatusThreadHelper : IASIProgressCallback4
    {
        /// <summary>
        /// Thread that owns the dialog and its message loop; TerminateWithoutDelegate reads IsAlive
        /// to decide whether to post to it.
        /// </summary>
        private Thread oQuoteOpenProgressDialogThread;
        private clsApplicationObject m_AppObject;
        /// <summary>
        /// Written by the dialog thread and read by every caller thread, so it may still be null
        /// right after construction.
        /// </summary>
        private ZALDETIAThreadBox4 oQuoteOpenProgressDialog;
        /// <summary>
        /// Passed to the dialog as its title when the dialog thread creates it.
        /// </summary>
        private string m_sFormTitle = string.Empty;

        public StatusThreadHelper(clsApplicationObject AppObject, string FormTitle)
        {
            m_AppObject = AppObject;
            m_sFormTitle = FormTitle;

            // Starting the thread in the constructor means the dialog appears as soon as the
            // helper is created, with no separate start call.
            oQuoteOpenProgressDialogThread = new Thread(QuoteOpenProgressDialogThread);
            oQuoteOpenProgressDialogThread.Name = "StatusThread";
            // The new thread's UI culture is copied from the creating thread's current culture, so
            // resource strings looked up on the dialog thread follow that culture.
            oQuoteOpenProgressDialogThread.CurrentUICulture = CultureInfo.CurrentCulture;
            oQuoteOpenProgressDialogThread.Start();
        }

        private void QuoteOpenProgressDialogThread()
        {
            // Created on the dialog thread so that thread owns the window handle and all later
            // Invoke calls are marshalled to it.
            oQuoteOpenProgressDialog = new ZALDETIAThreadBox4(string.Empty, m_sFormTitle);

            oQuoteOpenProgressDialog.SetProgressBarStyleToMarquee();
            oQuoteOpenProgressDialog.CancelButtonEnable(false);

            oQuoteOpenProgressDialog.TopMost = true;
            oQuoteOpenProgressDialog.StartPosition = FormStartPosition.CenterScreen;
            oQuoteOpenProgressDialog.ProgressBarVisible = true;
            oQuoteOpenProgressDialog.AnimationVisible = true;
            oQuoteOpenProgressDialog.CancelButtonVisible = false;
            oQuoteOpenProgressDialog.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            oQuoteOpenProgressDialog.MaximizeBox = false;
            oQuoteOpenProgressDialog.SetProgressBarStyleToMarquee();

            // Fills the quote-name placeholder of the resource format string with the configured
            // singular name for a retail quote.
            oQuoteOpenProgressDialog.SetLabelValue(string.Format(CenterpointQuoteControlsResources.Strings.LoadingQuoteDetails, m_AppObject.AppConfig.SystemNameRetailQuoteSingular));

            // A non-empty translated text replaces the formatted label set just above; an empty or
            // null one leaves that label in place.
            if (string.IsNullOrEmpty(m_AppObject.TranslationConfig.InitializingQuoteDetails) == false)
            {
                oQuoteOpenProgressDialog.SetLabelValue(m_AppObject.TranslationConfig.InitializingQuoteDetails);
            }

            // Blocks this thread in a message loop for the dialog; when the dialog closes, the
            // ApplicationContext ends the loop and the thread finishes.
            Application.Run(new ApplicationContext(oQuoteOpenProgressDialog));
        }

        /// <summary>
        /// Empty because the dialog is already built and shown by the constructor's thread.
        /// </summary>
        public void InitializeByDelegateOnly()
        {
            /* Don't need anything here */
        }

        public void SetMin(int Min)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            // InvokeRequired reports false while the dialog's handle does not exist yet, so it is
            // asked only once the dialog thread has created it. This polls every 50 ms, pumping the
            // current thread's messages, until the handle appears.
            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => SetMin(Min)));
                return;
            }

            oQuoteOpenProgressDialog.SetMin(Min);
        }

        public void SetMax(int Max)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            // Same handle wait as in SetMin; every forwarding member below repeats this null
            // check, wait and marshal pattern.
            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                // Invoke blocks the caller until the dialog thread has run the nested call, so the
                // maximum is in place before this method returns.
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => SetMax(Max)));
                return;
            }

            oQuoteOpenProgressDialog.SetMax(Max);
        }

        public void SetCurrentValue(int Value)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => SetCurrentValue(Value)));
                return;
            }

            oQuoteOpenProgressDialog.SetCurrentValue(Value);
        }

        public void TerminateByDelegateOnly()
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                // The nested call runs on the dialog thread, where InvokeRequired is false, so it
                // reaches the dialog's own TerminateByDelegateOnly.
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => TerminateByDelegateOnly()));
                return;
            }

            oQuoteOpenProgressDialog.TerminateByDelegateOnly();
        }

        public void CancelButtonEnable(bool Value)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => CancelButtonEnable(Value)));
                return;
            }

            oQuoteOpenProgressDialog.CancelButtonEnable(Value);
        }

        public void SetLabelValue(string Value)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => SetLabelValue(Value)));
                return;
            }

            oQuoteOpenProgressDialog.SetLabelValue(Value);
        }

        public void AbortWorkWithOptionalMessage(string Message)
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                // After the synchronous call, DoEvents pumps the caller thread's queue so any
                // message the abort raised there can be handled before returning.
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => AbortWorkWithOptionalMessage(Message)));
                Application.DoEvents();
                return;
            }

            oQuoteOpenProgressDialog.AbortWorkWithOptionalMessage(Message);
        }

        public void TerminateWithoutDelegate()
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            // When the dialog thread has already ended, no loop is left to run a posted call, so
            // the method falls through and calls the dialog directly on the caller's thread.
            if (oQuoteOpenProgressDialog.InvokeRequired && oQuoteOpenProgressDialogThread.IsAlive)
            {
                // BeginInvoke posts the call without waiting, so the caller does not block while
                // the dialog shuts down its own thread.
                oQuoteOpenProgressDialog.BeginInvoke(new MethodInvoker(() => TerminateWithoutDelegate()));
                Application.DoEvents();
                return;
            }

            oQuoteOpenProgressDialog.TerminateWithoutDelegate();
        }

        public void SetProgressBarStyleToMarquee()
        {
            // If the dialog is not available, bail out
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return;

            while (!oQuoteOpenProgressDialog.IsHandleCreated)
            {
                Application.DoEvents();
                Thread.Sleep(50);
            }

            if (oQuoteOpenProgressDialog.InvokeRequired)
            {
                oQuoteOpenProgressDialog.Invoke(new MethodInvoker(() => SetProgressBarStyleToMarquee()));
                return;
            }

            oQuoteOpenProgressDialog.SetProgressBarStyleToMarquee();
        }

        /// <summary>
        /// Runs the delegate synchronously on the dialog thread and returns its result; null comes
        /// back both when the dialog is missing and when the delegate itself returns null.
        /// </summary>
        public object Invoke(Delegate method, params object[] args)
        {
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return null;
            return oQuoteOpenProgressDialog.Invoke(method, args);
        }

        public object Invoke(Delegate method)
        {
            if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                return null;
            return oQuoteOpenProgressDialog.Invoke(method);
        }

        /// <summary>
        /// Reports true when there is no usable dialog, so a worker polling this stops instead of
        /// running on with no progress display.
        /// </summary>
        public bool Canceled
        {
            get
            {
                if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                    return true;
                return oQuoteOpenProgressDialog.Canceled;
            }
        }

        /// <summary>
        /// False until the dialog thread has created the dialog, so callers can poll this before
        /// sending updates.
        /// </summary>
        public bool UICreated
        {
            get
            {
                if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                    return false;
                return oQuoteOpenProgressDialog.UICreated;
            }
        }

        /// <summary>
        /// Defaults to true when there is no usable dialog; otherwise the dialog's own setting is
        /// passed through.
        /// </summary>
        public bool HandlesExceptions
        {
            get
            {
                if (oQuoteOpenProgressDialog == null || oQuoteOpenProgressDialog.IsDisposed)
                    return true;
                return oQuoteOpenProgressDialog.HandlesExceptions;
            }
        }
    }
}
