/*
 * Shows a progress dialog that, the first time it is activated, starts an external integration
 * executable on a worker thread and waits for it to finish. The nested runner builds a quoted
 * argument string from the app path, config, user credentials and quote ID, starts the process,
 * polls it once a second, and stores its exit code. It then raises IntegrationFinished, or
 * IntegrationUnhandledException on any exception, from the worker thread. The form marshals both
 * events to the UI thread with Invoke; on finish it shows RunBaseCampIntegrationStatus with the
 * exit code and closes with OK. The close button and closing the form set DoNotWait, which stops
 * the polling and suppresses the finished event.
 */
using System;
using System.IO;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Text;
using ZALDETIA.Errorhandler;

namespace ZALDETIA.GeneralUI
{
    public partial class RunBaseCampIntegration : Form
    {
        #region Private Attributes

        private HelpProvider hpHelpProvider;

        #endregion Private Attributes

        #region Private constants

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #endregion Private constants

        #region Private member variables

        /// <summary>
        /// These four values are passed unchanged to the runner when the integration starts.
        /// </summary>
        ClientIntegrationOnDemandConfig m_oConfig = null;
        clsQuotation m_oQuote = null;
        clsApplicationObject m_oAppObject = null;
        string m_sAppPath = null;
        /// <summary>
        /// Read and written only through RanOnce, so the integration starts on the first Activated
        /// event and never again.
        /// </summary>
        bool m_bRanOnce = false;
        /// <summary>
        /// Set in OnClosing and checked inside the marshalled finish callback, so a form that is
        /// closing does not open the status dialog.
        /// </summary>
        bool m_bClosing = false;

        /// <summary>
        /// Null until the first activation, which is why OnClosing and buttonClose_Click test for
        /// null.
        /// </summary>
        RunBaseCampIntegrationThreaded m_oRunIntegration;
        /// <summary>
        /// Lock object used only by RanOnce.
        /// </summary>
        private object m_oLocker = "locker";
        #endregion Private member variables

        #region Constructors

        public RunBaseCampIntegration(Icon icon, ClientIntegrationOnDemandConfig config, clsQuotation quote, clsApplicationObject appObject, string appPath)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = RunBaseCampIntegration.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword((Control)this, RunBaseCampIntegration.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator((Control)this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp((Control)this, true);

            Icon = icon;
            m_oConfig = config;
            m_oQuote = quote;
            m_oAppObject = appObject;
            m_sAppPath = appPath;
        }

        #endregion Constructors

        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            // This flag is set before the handlers are removed, so a finish callback already
            // queued through Invoke sees it and skips the status dialog.
            m_bClosing = true;
            if (m_oRunIntegration != null)
            {
                // Unsubscribing keeps later events off this form, and DoNotWait ends the worker's
                // polling loop. Nothing here ends the external process; only the wait stops.
                m_oRunIntegration.IntegrationFinished -= IntegrationFinished;
                m_oRunIntegration.IntegrationUnhandledException -= IntegrationUnhandledException;

                m_oRunIntegration.DoNotWait = true;
            }

            base.OnClosing(e);
        }

        #region Private Method variables

        private void RunIntegration()
        {
            // The status dialog reads this same log file from the app path. Deleting it first
            // means the dialog shows only this run's output, or "N/A" if the executable writes
            // none.
            if (File.Exists(Path.Combine(m_sAppPath, "BaseCampIntegrationStatus.log")))
            {
                File.Delete(Path.Combine(m_sAppPath, "BaseCampIntegrationStatus.log"));
            }

            // Handlers are attached before RunIntegration starts the thread, so a process that
            // exits quickly still has its events observed.
            m_oRunIntegration = new RunBaseCampIntegrationThreaded(m_oConfig, m_oQuote, m_oAppObject, m_sAppPath);
            m_oRunIntegration.IntegrationFinished += IntegrationFinished;
            m_oRunIntegration.IntegrationUnhandledException += IntegrationUnhandledException;
            // Returns at once; the worker thread does the waiting.
            m_oRunIntegration.RunIntegration();
        }

        private bool RanOnce
        {
            set
            {
                lock (m_oLocker)
                {
                    m_bRanOnce = value;
                }
            }
            get
            {
                lock (m_oLocker)
                {
                    return m_bRanOnce;
                }
            }
        }

        #endregion

        #region Event Handlers

        private void RunBaseCampIntegration_Activated(object sender, System.EventArgs e)
        {
            // Activated fires every time the form regains focus, for example after an error dialog
            // closes; the flag makes only the first one start the run.
            if (!RanOnce)
            {
                RanOnce = true;
                RunIntegration();
            }
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            if (m_oRunIntegration != null)
            {
                // Tells the worker to stop waiting and not to raise IntegrationFinished. The
                // handlers stay attached until OnClosing, which runs when assigning DialogResult
                // closes the form.
                m_oRunIntegration.DoNotWait = true;
            }
                        
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Runs on the worker thread. The handle and disposal checks stop Invoke from being called
        /// on a form that has no window or is already disposed.
        /// </summary>
        private void IntegrationUnhandledException(Exception error)
        {
            if (!IsHandleCreated || IsDisposed)
            {
                return;
            }

            // Invoke blocks the worker until the error dialog is closed.
            Invoke(new MethodInvoker(() =>
                    {
                        ErrorHandler theErrorHandler = new ErrorHandler(error);
                        theErrorHandler.ShowDialog();            
                    }));
        }

        /// <summary>
        /// Runs on the worker thread, with the same handle and disposal guard as the exception
        /// handler.
        /// </summary>
        private void IntegrationFinished()
        {
            if (!IsHandleCreated || IsDisposed)
            {
                return;
            }

            Invoke(new MethodInvoker(() =>
                    {
                        if (!m_bClosing)
                        {
                            // The event is raised only when DoNotWait was still false after the
                            // polling loop ended. DoNotWait is only ever set to true, so the
                            // process had exited and ReturnCode holds its exit code.
                            RunBaseCampIntegrationStatus theForm = new RunBaseCampIntegrationStatus(Icon, m_sAppPath, m_oConfig, m_oRunIntegration.ReturnCode);
                            theForm.ShowDialog(this);

                            // Once the status dialog is closed, this progress dialog closes with
                            // OK.
                            DialogResult = DialogResult.OK;
                        }
                    }));
        }

        #endregion Event Handlers

        #region Private classes

        //Class used to do runIntegration threaded
        private class RunBaseCampIntegrationThreaded
        {
            #region Constructors
            /// <summary>
            /// Holds the inputs until RunIntegrationThread builds the process arguments from them.
            /// </summary>
            public RunBaseCampIntegrationThreaded(ClientIntegrationOnDemandConfig config, clsQuotation quote, clsApplicationObject appObject, string appPath)
            {
                m_oConfig = config;
                m_oQuote = quote;
                m_oAppObject = appObject;
                m_sAppPath = appPath;
            }
            #endregion Constructors
            #region Private member variables

            ClientIntegrationOnDemandConfig m_oConfig = null;
            clsQuotation m_oQuote = null;
            clsApplicationObject m_oAppObject = null;
            string m_sAppPath = null;

            #endregion Private member variables

            #region Public properties
            /// <summary>
            /// Set only when the process has exited; otherwise it keeps the enum's default value.
            /// </summary>
            public IntegrationTaskReturnCode ReturnCode
            {
                get;
                set;
            }

            /// <summary>
            /// Set by the form's UI thread and read by the worker at each poll, so it takes effect
            /// within about one second.
            /// </summary>
            public bool DoNotWait
            {
                get;
                set;
            }
            #endregion Public properties

            #region Public events
            public event OnIntegrationFinishedHandler IntegrationFinished;
            public event OnIntegrationUnhandledExceptionHandler IntegrationUnhandledException;
            #endregion Public events

            #region Public methods
            public void RunIntegration()
            {
                // The wait cursor is set and reset around the thread start only, not for the time
                // the process runs.
                Cursor.Current = Cursors.WaitCursor;
                // A new Thread is a foreground thread by default, so it can keep the application
                // process alive until the polling loop ends.
                Thread oThread = new Thread(RunIntegrationThread);
                oThread.Start();
                Cursor.Current = Cursors.Default;
            }
            #endregion Public methods

            #region Private methods

            private void RunIntegrationThread()
            {
                try
                {
                    // The executable is started from the integration location, which is also used
                    // as its working directory.
                    ProcessStartInfo sParameters = new ProcessStartInfo()
                    {
                        FileName = Path.Combine(m_oConfig.BaseCampIntegrationLocation, "BaseCampIntegrationFrameworkOnDemand.exe"),
                        WorkingDirectory = m_oConfig.BaseCampIntegrationLocation,
                        CreateNoWindow = true,
                        WindowStyle = ProcessWindowStyle.Hidden,
                        UseShellExecute = true,   
                    };

                    // Each argument is written as "name:value" in double quotes, separated by
                    // spaces. For example, app path C:\App\ becomes "location:C:\App\\", because
                    // the trailing backslash is doubled before the closing quote. The quote ID is
                    // numeric and is appended without escaping.
                    StringBuilder sSb = new StringBuilder();
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"location:");
                    sSb.Append(EscapeArgumentValue(m_sAppPath));
                    sSb.Append(@""" "); //ends the arg and adds a space
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"task:Run");
                    sSb.Append(@""" "); //ends the arg and adds a space
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"clientname:");
                    sSb.Append(EscapeArgumentValue(m_oConfig.ClientName));
                    sSb.Append(@""" "); //ends the arg and adds a space
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"username:");
                    sSb.Append(EscapeArgumentValue(m_oAppObject.User.UserName));
                    sSb.Append(@""" "); //ends the arg and adds a space
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"password:");
                    sSb.Append(EscapeArgumentValue(m_oAppObject.User.Password));
                    sSb.Append(@""" "); //ends the arg and adds a space
                    sSb.Append(@""""); //args enclosed in quote marks
                    sSb.Append(@"quoteid:");
                    sSb.Append(m_oQuote.QuotationID.ToString());
                    sSb.Append(@"""");

                    sParameters.Arguments = sSb.ToString();

                    // A failure to start the process throws, and the catch block reports it.
                    Process oIntegrationProcess = Process.Start(sParameters);

                    // Waiting with a one-second timeout instead of without a limit lets a
                    // DoNotWait set by the form end the loop within about a second.
                    while (!oIntegrationProcess.HasExited && !DoNotWait)
                    {
                        oIntegrationProcess.WaitForExit(1000);
                    }

                    // The exit code is cast directly to the enum; a code with no matching member
                    // still casts and keeps its numeric value.
                    if (oIntegrationProcess.HasExited)
                    {
                        ReturnCode = (IntegrationTaskReturnCode)oIntegrationProcess.ExitCode;
                    }

                    // Skipped once DoNotWait is set, so a form that is closing does not receive
                    // the event.
                    if (IntegrationFinished != null && !DoNotWait)
                    {
                        IntegrationFinished();
                    }
                }
                catch (Exception ex)
                {
                    // If OnClosing has already unsubscribed, the null-conditional call drops the
                    // exception silently.
                    IntegrationUnhandledException?.Invoke(ex);
                }
            }

            //Escapes quote marks and the backslashes before them so a value stays inside its quoted arg
            private static string EscapeArgumentValue(string value)
            {
                // Null or empty is returned unchanged. StringBuilder.Append adds nothing for null,
                // so the argument becomes just its "name:" prefix.
                if (String.IsNullOrEmpty(value))
                {
                    return value;
                }

                StringBuilder sEscaped = new StringBuilder();
                // Counts a run of backslashes whose output depends on the next character.
                int iBackslashes = 0;
                foreach (char cChar in value)
                {
                    if (cChar == '\\')
                    {
                        iBackslashes++;
                        continue;
                    }

                    if (cChar == '"')
                    {
                        // Before a quote, n backslashes become 2n+1: each one is doubled to stay
                        // literal, plus one to escape the quote. For example, a\"b becomes a\\\"b.
                        sEscaped.Append('\\', iBackslashes * 2 + 1);
                    }
                    else
                    {
                        // Backslashes that are not followed by a quote are literal and copied
                        // unchanged.
                        sEscaped.Append('\\', iBackslashes);
                    }
                    sEscaped.Append(cChar);
                    iBackslashes = 0;
                }
                // Trailing backslashes are doubled because the caller appends the closing quote
                // right after the value. For example, C:\App\ becomes C:\App\\.
                sEscaped.Append('\\', iBackslashes * 2);

                return sEscaped.ToString();
            }

            #endregion Private methods

            #region Delegates

            public delegate void OnIntegrationFinishedHandler();
            public delegate void OnIntegrationUnhandledExceptionHandler(Exception error);

            #endregion Delegates
        }

        #endregion Private classes
    }
}
