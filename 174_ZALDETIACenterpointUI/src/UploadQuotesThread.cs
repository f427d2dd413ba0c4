/*
 * Shows the quotes queued for background work in a list, then uploads or orders each one and
 * writes a status into its row. RunUpload drives the work and may run off the UI thread, so every
 * control access goes through the Safe* helpers, which marshal with Invoke. LoadTable builds one
 * tagged row per quote, plus an optional last row for uploading quote errors at logoff.
 * ProcessQuotes then locks, loads and sends each quote, and ProcessQuoteErrors handles that last
 * row. The Cancel flag, the logoff timer flag, mbFoundError and mbContinueWithOutUserClick are
 * shared between the worker and the UI. They decide whether the loop keeps going and which
 * DialogResult btnOK or FinishByDelegateOnly sets.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Timers;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.GeneralUI;
using ZALDETIA.QuoteManagement;
using WeltaRia.ProgrammingPoints;
using WeltaRia.Log;
using WeltaRia.VersionInfo;
using CenterpointUIResources;
using WeltaRia.DaltaRix;
using ZALDETIA.RemoteDataAccess;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Summary description for UploadQuotesThread.
    /// </summary>
    public class UploadQuotesThread : System.Windows.Forms.Form
    {
        // Start :: Helper Code
        //
        #region Helper
        //
        //
        // HELP_FILE_NAME should always be set to the name of the file being used to store help topics
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        // HELP_FILE_TOPIC should always be set to path of the helpfile topic for this particular form
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Upload_Quotes_Form.htm";

        /// <summary>
        /// Created in the constructor rather than in InitializeComponent, and pointed at this
        /// form's help topic so the title-bar help button opens that page.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        /// <summary>
        /// Set to true by the Load handler and read or written only under lock, so another thread
        /// can check whether the form has been created before driving it.
        /// </summary>
        private bool m_bUICreated = false;
        /// <summary>
        /// Set by the Cancel button through the Cancel property, which takes a lock. Both loops
        /// test it before each row.
        /// </summary>
        private bool mbCancel = false;
        /// <summary>
        /// The thread that called InitializeByDelegateOnly, stored under lock.
        /// </summary>
        private Thread targetThread = null;
        /// <summary>
        /// Set by AbortWork. OnClosing checks it under lock so that AbortWork runs at most once.
        /// </summary>
        private bool aborting = false;
        /// <summary>
        /// Checked at the end of RunUpload: OK is re-enabled only while this is false.
        /// </summary>
        private bool mbOkDisabled = false;
        /// <summary>
        /// Set when any row fails. btnOK then returns DialogResult.No instead of OK.
        /// </summary>
        private bool mbFoundError = false;
        private readonly clsApplicationObject m_oAppObject;

        /// <summary>
        /// Security setting name. When the user validates it, the View, Cancel and OK buttons are
        /// hidden and the logoff timeout may be armed.
        /// </summary>
        private const string SecuritySettingToHideButtons = "HideAllButtonsDuringQuoteUpload";
        
        /// <summary>
        /// Written from the timer's Elapsed callback. Once true, ProcessQuotes stops starting rows
        /// and ProcessQuoteErrors returns at once.
        /// </summary>
        private bool m_bQuoteUploadTimerElapsed = false;
        /// <summary>
        /// The caller's list. LoadTable makes one row per entry, and a non-empty list is one of the
        /// conditions for the quote errors row.
        /// </summary>
        List<UploadQuoteData> alQuotes;
        /// <summary>
        /// True when the form runs while the application is closing. It enables the timeout and the
        /// errors row, and it keeps failures from asking for a user click.
        /// </summary>
        private bool m_bCalledDuringLogOff = false;
        /// <summary>
        /// Cleared in OnClosing so that TerminateByDelegateOnly does not call Close on a form that
        /// is already closing.
        /// </summary>
        private bool requiresClose = true;
        /// <summary>
        /// Starts true and is cleared by a row failure only when not at logoff.
        /// FinishByDelegateOnly maps it to OK or No.
        /// </summary>
        private bool mbContinueWithOutUserClick = true;

        /// <summary>
        /// Threadsafe delegate declarations
        /// </summary>
        /// <param name="control"></param>
        /// <param name="enabled"></param>
        private delegate void SetControlEnabled(Control control, bool enabled);
        /// <summary>
        /// Signatures used by the Safe* helpers to re-invoke themselves on the UI thread through
        /// Control.Invoke.
        /// </summary>
        private delegate void AddListViewItem(ListViewItem item);
        private delegate int GetListViewItemCount();
        private delegate ListViewItem GetListViewItem(int index);
        private delegate void ThisRefresh();
        private delegate void SetItemText(ListViewItem item, string text, int subItemNum);

        /// <summary>
        /// Provides a  object log for the messages logged. 
        /// </summary>
        private readonly LogUtility m_oLogUtility;

        /// <summary>
        /// dicates the log file name
        /// </summary>
        const string LOG_FILE = "MessagesUQT.log";

        /// <summary>
        /// Optional hooks. BeforeQuoteUpload and AfterQuoteUpload return true when this is null.
        /// </summary>
        private readonly WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// One font instance shared by every row the form adds.
        /// </summary>
        private readonly System.Drawing.Font m_oListViewItemFont = new Font("Microsoft Sans Serif", (float)8.25, FontStyle.Regular, GraphicsUnit.Point, ((System.Byte)(0)));

        /// <summary>
        /// Performs non-order uploads. It is built with this form's BeforeQuoteUpload and
        /// AfterQuoteUpload methods as callbacks.
        /// </summary>
        private readonly UploadQuoteToServerShared m_oUploadQuoteToServer;

		/// <summary>
		/// Stores the inputs, sets up help and logging, builds the uploader and fills the designer
		/// caption placeholders. No work starts until RunUpload is called.
		/// </summary>
		public UploadQuotesThread(Icon icon, clsApplicationObject AppObject, List<UploadQuoteData> Quotes, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints, bool calledDuringLogOff = false)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            
            // The provider must exist before the help properties below are assigned to it.
            hpHelpProvider = new HelpProvider();
            
            //set the values for the hpHelpProvider
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;
            m_oAppObject = AppObject;
            alQuotes = Quotes;
            m_oProgrammingPoints = programmingPoints;
            m_bCalledDuringLogOff = calledDuringLogOff;

            // Each form instance writes to LOG_FILE under the application path. Every line gets
            // the "[UQT]" prefix added by WriteMessageToLogFile.
            m_oLogUtility = new LogUtility(m_oAppObject.AppPath, LOG_FILE, false, 14);

            // This remote access object is given only to the shared uploader. Ordering, PO checks
            // and error logging use m_oAppObject.RemoteDataAccess instead.
            var remoteDataAccess = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);

            m_oUploadQuoteToServer = new UploadQuoteToServerShared
                                         (
                                             m_oAppObject.LocalDataAccess, m_oAppObject.ThreadDataAccess,
                                             remoteDataAccess, m_oAppObject.User,
                                             BeforeQuoteUpload, AfterQuoteUpload
                                         );

            // Depends on m_oAppObject.User, so it runs after the fields above are assigned.
            SetupButtonVisibility(m_oAppObject);

            // The resource text for the caption and the first column header is used as a format
            // string. Its placeholder receives the configured plural or singular quote name.
            Text = string.Format(Text, AppObject.AppConfig.SystemNameRetailQuotePluralCaps);
            columnHeader1.Text = string.Format(columnHeader1.Text, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
		}

        /// <summary>
        /// Starts a one-shot timer that stops further quote processing once it elapses.
        /// </summary>
        /// <param name="calledDuringLogOff">if true, we are needing to start a timer
        ///                                         so that the upload does not hold up
        ///                                         closing the app</param>
        private void SetQuoteUploadTimer(clsApplicationObject appObject, bool calledDuringLogOff)
        {
            // Outside logoff no timer is created, so the run has no time limit.
            if (!calledDuringLogOff)
            {
                return;
            }

            // Both the hide-buttons security setting and a positive timeout are required, so a
            // user who can still see Cancel is never cut off.
            if (!EnableQuoteUploadTimer(appObject))
            {
                return;
            }

            // The interval is in milliseconds from configuration and counts from the start of
            // RunUpload.
            var timer = new System.Timers.Timer(appObject.AppConfig.QuoteUploadTimeOutDuringLogOffInMilliseconds);
            timer.Elapsed += QuoteUploadTimer_Elapsed;

            // With AutoReset off, Elapsed fires once. It is raised on a thread-pool thread, which
            // is why the handler only sets a flag.
            timer.AutoReset = false;
            timer.Enabled = true;
        }

        /// <summary>
        /// Event Handler when our timer (provided via SetQuoteUploadTimer) elapses
        /// 
        /// The purpose of this is to prevent the UI getting hung up on a failed upload (firewall or otherwise)
        /// when the user has elected to have an auto-close thread during app shutdown.
        /// </summary>
        private void QuoteUploadTimer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            // Checked only between rows, so a quote that is already being uploaded finishes. The
            // timeout limits when the next row may start, not how long one upload takes.
            m_bQuoteUploadTimerElapsed = true;
        }

        private void SetupButtonVisibility(clsApplicationObject appObject)
        {
            // The chained assignment gives all three buttons the same visibility.
            btnOK.Visible = butCancel.Visible = butView.Visible = ShowViewErrorsCancelOKButtons(appObject);
        }

        private bool EnableQuoteUploadTimer(clsApplicationObject appObject)
        {
            // Short-circuit order: a null user returns false before ValidateSecurity is called. A
            // timeout of zero or less also returns false.
            return (appObject.User != null
                && appObject.User.ValidateSecurity(SecuritySettingToHideButtons)                 // user is set to hide these buttons
                && appObject.AppConfig.QuoteUploadTimeOutDuringLogOffInMilliseconds > 0  // app config is set to use the timeout value
                    );
        }

        private bool ShowViewErrorsCancelOKButtons(clsApplicationObject appObject)
        {
            // A null user keeps the buttons visible. They are hidden only when the security check
            // passes.
            if (appObject.User != null
                && appObject.User.ValidateSecurity(SecuritySettingToHideButtons))  // user is set to hide these buttons
            {
                return false;
            }

            return true;
        }


        /// <summary>
        /// Disposes the designer container, which holds imageList1, then the base form.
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

        /// <summary>
        /// requiresClose is cleared first, so a later TerminateByDelegateOnly will not call Close
        /// again while the form is already closing.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            requiresClose = false;
            lock (this)
            {
                if (!aborting)
                    AbortWork();
            }
            base.OnClosing(e);
        }

        /// <summary>
        /// Records the calling thread as the target thread.
        /// </summary>
        public void InitializeByDelegateOnly()
        {
            SetTargetThread(Thread.CurrentThread);
        }

        /// <summary>
        /// The lock lets a thread other than the UI thread read the flag set by the Load handler.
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

        /// <summary>
        /// Writes from the Cancel button and reads from the worker loop both go through this lock.
        /// </summary>
        public bool Cancel
        {
            get
            {
                lock (this)
                {
                    return mbCancel;
                }
            }
            set
            {
                lock (this)
                {
                    mbCancel = value;
                }
            }
        }

        /// <summary>
        /// Sets Enabled directly without Invoke, so the caller must be on the UI thread.
        /// </summary>
        public void SetCancelButtonEnabledProperty(bool enabled)
        {
            butCancel.Enabled = enabled;
        }

        /// <summary>
        /// Sets Enabled directly without Invoke, so the caller must be on the UI thread.
        /// </summary>
        public void SetOKButtonEnabledProperty(bool enabled)
        {
            btnOK.Enabled = enabled;
        }

        /// <summary>
        /// Closes the form only when OnClosing has not already run.
        /// </summary>
        public void TerminateByDelegateOnly()
        {
            if (requiresClose)
                Close();
        }

        private void SetTargetThread(Thread target)
        {
            lock (this)
            {
                targetThread = target;
            }
        }

        private void AbortWork()
        {
            // Marks the abort as started, so OnClosing skips AbortWork on any later close.
            aborting = true;
            if ((targetThread != null) && (targetThread.IsAlive))
            { }
        }

        /// <summary>
        /// Read-only view of the flag that row failures clear when not at logoff.
        /// </summary>
        public bool ContinueWithOutUserClick
        {
            get { return mbContinueWithOutUserClick; }
        }


        /// <summary>
        /// No row failure outside logoff gives OK; otherwise No, so the caller can tell that the
        /// user should look at the list.
        /// </summary>
        public void FinishByDelegateOnly()
        {
            if (mbContinueWithOutUserClick)
                DialogResult = DialogResult.OK;
            else
                DialogResult = DialogResult.No;
        }

        #endregion

        //
        //
        // End :: Helper Code

        #region Designer generated code
        //
        //
        // Start :: Code modifiable by designer
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button butView;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.Button butCancel;
        /// <summary>
        /// Column 0 holds the task text and column 1, written through sub-item index 1, holds the
        /// status.
        /// </summary>
        private System.Windows.Forms.ListView listView1;
        /// <summary>
        /// Its designer text holds a placeholder that the constructor fills with the singular quote
        /// name.
        /// </summary>
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UploadQuotesThread));
            this.butView = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.butCancel = new System.Windows.Forms.Button();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // butView
            // 
            resources.ApplyResources(this.butView, "butView");
            this.butView.Name = "butView";
            this.butView.Click += new System.EventHandler(this.butView_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            this.imageList1.Images.SetKeyName(3, "");
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            this.listView1.FullRowSelect = true;
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.MultiSelect = false;
            this.listView1.Name = "listView1";
            this.listView1.ShowGroups = false;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // UploadQuotesThread
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.butView);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.butCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "UploadQuotesThread";
            this.Load += new System.EventHandler(this.UploadQuotesThread_Load);
            this.ResumeLayout(false);

        }

		#endregion

		#region Event Handlers for our Delegates

        public delegate void UpdateControlDelegateBool(bool Value);

        //
		//
		// End :: Code modifiable by designer
		//

		//
		//
		// Start :: Delegate and Thread Code
		//
        /// <summary>
        /// Our essential thread.  Replaces our delegate.
        /// </summary>
        public void RunUpload()
        {
            // The try/finally only guarantees the closing log line. Exceptions from LoadTable or
            // from outside a row still reach the caller.
            try
            {
                // Arming the timer first makes the logoff timeout cover the whole run, including
                // building the table.
                SetQuoteUploadTimer(m_oAppObject, m_bCalledDuringLogOff);

                // View and OK stay disabled during the run. Cancel is enabled only once a quote
                // has actually been loaded.
                SafeSetControlEnabled(butView, false);
                SafeSetControlEnabled(btnOK, false);

                // Adds a note to the start log line only when running at logoff.
                var x = m_bCalledDuringLogOff ? "while closing application" : string.Empty;
                var threadType = "Foreground";

                var startMessage = string.Format("Running Quote Upload via {0}Thread {1}", threadType, x);
                WriteMessageToLogFile(startMessage);

                // Rows must exist before processing, because ProcessQuotes reads the quote data
                // back from each row's tag.
                LoadTable();

                ProcessRowsOfListView();

                // Final state: View is enabled so the user can read errors, Cancel is disabled,
                // and OK depends on mbOkDisabled.
                SafeSetControlEnabled(butView, true);
                SafeSetControlEnabled(butCancel, false);
                SafeSetControlEnabled(btnOK, (!mbOkDisabled));
            }
            finally
            {
                // Runs even when an exception leaves the try block, so the log always shows that
                // the run ended.
                WriteMessageToLogFile("Quitting " + "Foreground" + " thread.");
            }
        }

        /// <summary>
        /// BeginUpdate, Clear and EndUpdate are posted with BeginInvoke when called off the UI
        /// thread. The rows themselves are added synchronously through SafeAddListViewItem.
        /// </summary>
        private void LoadTable()
        {
            if (listView1.InvokeRequired)
            {
                listView1.BeginInvoke((Action)(() => listView1.BeginUpdate()));
            }
            else
            {
                listView1.BeginUpdate();
            }

            if (listView1.InvokeRequired)
            {
                listView1.BeginInvoke((Action)(() => listView1.Items.Clear()));
            }
            else
            {
                listView1.Items.Clear();
            }
            // Each row's tag keeps its UploadQuoteData and an error text. The error text stays
            // empty until a failure, and View shows it.
            foreach (UploadQuoteData alQuote in alQuotes)
            {
                // The task column text depends on which quote fields are filled in; see
                // GetTaskColumnVerbiageForQuoteRows.
                string taskVerbiage = GetTaskColumnVerbiageForQuoteRows(alQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

                // The row starts with the "waiting" status text and an image index of -1, so no
                // image is shown.
                var lv = new ListViewItem(
                                    new string[] { taskVerbiage, Strings.UploadQuotesThreadForm_Waiting },
                                    -1, SystemColors.WindowText, SystemColors.Window, m_oListViewItemFont);

                var tag = new ListViewItemTag();
                tag.UploadQuoteData = alQuote;
                tag.ErrorMessage = string.Empty;
                lv.Tag = tag;

                SafeAddListViewItem(lv);
            }

            // The errors row is always appended after every quote row.
            // GetHighestIndexOfQuotesToProcess and GetQuoteErrrosUploadRow both rely on it being
            // last.
            AddUploadQuoteErrorsRowIfRequired();

            if (listView1.InvokeRequired)
            {
                listView1.BeginInvoke((Action)(() => listView1.EndUpdate()));
            }
            else
            {
                listView1.EndUpdate();
            }            
            // Repaints the whole form through the marshaling helper.
            SafeRefresh();
        }

        /// <summary>
        /// Both arguments go through PreConditionHelper before any formatting.
        /// </summary>
        private string GetTaskColumnVerbiageForQuoteRows(UploadQuoteData uploadQuoteData, string systemNameRetailQuoteSingularCaps)
        {
            PreConditionHelper.ArgumentIsNull(uploadQuoteData, "uploadQuoteData");
            PreConditionHelper.ArgumentIfNullOrEmpty(systemNameRetailQuoteSingularCaps, "systemNameRetailQuoteSingularCaps");

            // A quote with both number and name uses the three-value format, one with only a name
            // uses the two-value format, and one with only a number or neither gets an empty task
            // text.
            if (!string.IsNullOrEmpty(uploadQuoteData.QuoteNumber) 
                && !string.IsNullOrEmpty(uploadQuoteData.QuoteName))
            {
                return string.Format(
                        Strings.TaskColumnVerbiageQuoteNumberQuoteName,
                        systemNameRetailQuoteSingularCaps,
                        uploadQuoteData.QuoteNumber,
                        uploadQuoteData.QuoteName);
            }
            else if (!string.IsNullOrEmpty(uploadQuoteData.QuoteName))
            {
                return string.Format(
                        Strings.TaskColumnVerbiageQuoteNameOnly,
                        systemNameRetailQuoteSingularCaps,
                        uploadQuoteData.QuoteName);
            }

            return string.Empty;
        }

        /// <summary>
        /// Uploading quote errors is only enabled when all of these conditions are true:
        /// * user is closing CP (since this is only enabled during when this form is displayed at logoff)
        /// * the quote error config setting is enabled
        /// * there are quotes to upload
        /// </summary>
        private void AddUploadQuoteErrorsRowIfRequired()
        {
            // The same three-part test is used when processing rows, so the row is added exactly
            // when it will later be processed.
            if (!ShouldUploadDesignErrors())
            {
                return;
            }

            // Visible buttons choose the normal caption and hidden buttons choose the alternate
            // caption. Both are filled with the singular quote name.
            string taskColumnVerbiage = 
                string.Format(ShowViewErrorsCancelOKButtons(m_oAppObject)
                    ? Strings.UploadQuotesThreadFormQuotesErrorsCaption
                    : Strings.UploadQuotesThreadFormQuotesErrorsAlternateCaption,
                        m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            // This row gets no Tag, so View does nothing for it, and ProcessQuotes never reaches
            // it because of the count returned by GetHighestIndexOfQuotesToProcess.
            var lv = new ListViewItem(
                        new string[] { taskColumnVerbiage, Strings.UploadQuotesThreadForm_Waiting },
                        -1, SystemColors.WindowText, SystemColors.Window, m_oListViewItemFont);

            SafeAddListViewItem(lv);
        }

        /// <summary>
        /// Called from table building, row counting, row lookup and processing, so every caller
        /// agrees on whether the last row is the errors row.
        /// </summary>
        private bool ShouldUploadDesignErrors()
        {
            if (!m_bCalledDuringLogOff)
            {
                return false; // Only applies when closing CP
            }

            if (!m_oAppObject.AppConfig.UploadQuoteErrorsToServer)
            {
                return false; // Quote design error uploading is not enabled
            }

            if (alQuotes.Count <= 0)
            {
                return false; // No quotes to upload
            }
            
            return true;
        }

        /// <summary>
        /// Quote rows are processed first and the errors row last, which matches the order
        /// LoadTable builds them in.
        /// </summary>
        private void ProcessRowsOfListView()
        {
            // Despite its name this is a row count: with 3 quotes and the errors row the list
            // holds 4 rows, and 4 - 1 = 3 rows are processed.
            int numRowsToProcess = GetHighestIndexOfQuotesToProcess();

            ProcessQuotes(numRowsToProcess);

            ProcessQuoteErrors();
        }

        /// <summary>
        /// Skips the errors upload when the logoff timeout has fired, the user cancelled, or the
        /// errors row was never added.
        /// </summary>
        private void ProcessQuoteErrors()
        {
            if (m_bQuoteUploadTimerElapsed)
            {
                return;
            }

            if (Cancel)
            {
                return;
            }

            if (!ShouldUploadDesignErrors())
            {
                return;
            }

            // The first text goes to the log file and the second is shown in the errors row.
            WriteAndDisplayMessageForQuoteUpload(
                    "Uploading quote errors to server via foreground thread.", 
                    Strings.UploadQuotesThreadForm_Uploading);

            // Without a network the row shows the unavailable message and nothing is sent.
            if (!m_oAppObject.NetworkIsAvailable)
            {
                WriteAndDisplayMessageForQuoteUpload(Strings.UploadQuotesThreadFormNetworkIsUnavailable, Strings.UploadQuotesThreadFormNetworkIsUnavailable);
                return;
            }

            // An empty result means success, and any other text is treated as the error.
            string taskResult = UploadQuoteErrors();

            if (string.IsNullOrEmpty(taskResult))
            {
                WriteAndDisplayMessageForQuoteUpload("Finished uploading quote errors to server.", Strings.UploadQuotesThreadForm_Done);
                return;
            }

            // Failures are prefixed, posted to the application error log, logged to this form's
            // file and shown in the row as an error status.
            taskResult = "The following error occurred while sending upload quote results to the server: " + taskResult;
            m_oAppObject.ErrorLog.PostMessage(taskResult);

            WriteAndDisplayMessageForQuoteUpload(taskResult, Strings.UploadQuotesThreadForm_Error);
        }

        /// <summary>
        /// Gathers the locally errored quotes with machine ID, user ID and the version read from a
        /// file, then sends them in one remote call. Any error text comes back through the ref
        /// argument.
        /// </summary>
        private string UploadQuoteErrors()
        {
            var uploadQuoteErrorLoggingInfo = new UploadQuoteErrorLoggingInfo();

            uploadQuoteErrorLoggingInfo.QuoteInfo = m_oAppObject.LocalDataAccess.GetErroredQuotes();
            uploadQuoteErrorLoggingInfo.MachineID = m_oAppObject.User.MachineID;
            uploadQuoteErrorLoggingInfo.UserID = m_oAppObject.User.UserID;
            uploadQuoteErrorLoggingInfo.ApplicationVersion = VersionInfoLogic.GetVersionInfoFromFile("FENMERO_App.ver", false);

            // The count message is passed with empty display text, so it only goes to the log file
            // and the row keeps its "uploading" status.
            string messageFormat = string.Format(
                                    Strings.UploadQuotesThreadFormFoundQuotesErrorsToUpload, 
                                    uploadQuoteErrorLoggingInfo.QuoteInfo.Count, 
                                    m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);

            WriteAndDisplayMessageForQuoteUpload(messageFormat, "");

            foreach (NameGuidValue nameGuidValue in uploadQuoteErrorLoggingInfo.QuoteInfo)
            {
                // Logs each errored quote on its own line as a tab, its ID, a colon and its name.
                WriteAndDisplayMessageForQuoteUpload("\t" + nameGuidValue.ID + ":" + nameGuidValue.Name, "");                
            }

            string taskResult = string.Empty;
            // taskResult starts empty, and the remote call can set it through ref. The result is
            // returned unchanged to ProcessQuoteErrors.
            m_oAppObject.RemoteDataAccess.SendUploadQuoteLoggingInfo(uploadQuoteErrorLoggingInfo, ref taskResult);
            return taskResult;
        }
        /// <summary>
        /// Writes to the log file and displays a message within the listView
        /// </summary>
        /// <param name="messageToWrite">message to write to the log file.  if empty or white space, message will not be written to file</param>
        /// <param name="messageToDisplay">if empty or white space, message will not be updated within the listView</param>
        private void WriteAndDisplayMessageForQuoteUpload(string messageToWrite = "", string messageToDisplay = "")
        {
            // Empty or whitespace text is skipped for each target on its own, so a caller can log
            // without displaying, or display without logging.
            if (!string.IsNullOrWhiteSpace(messageToWrite))
            {
                WriteMessageToLogFile(messageToWrite);
            }
            if (!string.IsNullOrWhiteSpace(messageToDisplay))
            {
                // Returns null when the errors row is not in use. Callers here pass display text
                // only after ShouldUploadDesignErrors is true.
                ListViewItem quoteErrorsUploadRow = GetQuoteErrrosUploadRow();
                SafeSetItemText(quoteErrorsUploadRow, messageToDisplay, 1);
            }
        }

        private ListViewItem GetQuoteErrrosUploadRow()
        {
            if (ShouldUploadDesignErrors())
            {
                // The errors row is the last item, so its index is the count minus one.
                int quoteErrorsRowIndex = SafeGetListViewItemCount() - 1;
                return SafeGetListViewItem(quoteErrorsRowIndex);
            }

            return null;
        }
        /// <summary>
        /// Writes a message to the log file
        /// </summary>
        /// <param name="messageToWrite">message used to write to the log file</param>
        private void WriteMessageToLogFile(string messageToWrite)
        {
            // The prefix marks every line this form writes.
            m_oLogUtility.PostMessage("[UQT]" + messageToWrite);
        }

        /// <summary>
        /// Returns how many leading rows are quote rows, leaving out the trailing errors row when
        /// it exists.
        /// </summary>
        private int GetHighestIndexOfQuotesToProcess()
        {
            int listViewItemCount = SafeGetListViewItemCount();

            if (ShouldUploadDesignErrors())
            {
                // Quote Upload Errors is included as an item in our listView, which
                //   may not have quote numbers
                return listViewItemCount - 1;
            }

            return listViewItemCount;
        }
        
        /// <summary>
        /// Processes the first numberOfRowsToProcessInListView items rows within our listView
        /// </summary>
        /// <param name="numberOfRowsToProcessInListView">the number of rows in the listView that will be processed</param>
        private void ProcessQuotes(int numberOfRowsToProcessInListView)
        {
            // The count must be at least 0 with no upper bound. Zero runs the loop no times.
            PreConditionHelper.ArgumentIsOutOfRange(numberOfRowsToProcessInListView, "numberOfRowsToProcessInListView", 0, null);

            // A single lock owner ID is used for the whole run, and the same ID that takes each
            // lock is used to release it in the finally block.
            var quoteOrder = new QuoteOrder(m_oAppObject);
            var lockUserID = Guid.NewGuid();

            for (int i = 0; i < numberOfRowsToProcessInListView; i++)
            {
                // The timeout stops the loop for good with break. Cancel uses continue, so the
                // loop walks the remaining rows without touching them and they keep the "waiting"
                // status.
                if (m_bQuoteUploadTimerElapsed)
                {
                    break;
                }

                if (Cancel)
                {
                    continue;
                }

                ListViewItem item = SafeGetListViewItem(i);
                // Rows below the processed count were built by LoadTable and always carry a
                // ListViewItemTag.
                var tag = (ListViewItemTag)item.Tag;

                // The process requested when the list was built. It is compared after locking with
                // what the database now holds.
                QueueBackgroundProcess processRequested = tag.UploadQuoteData.QueueBackgroundProcess;

                // Tracks whether this pass took the lock, so the finally block releases only locks
                // it owns.
                bool mbLocked = false;

                try
                {
                    var message = "";
                    WriteMessageToLogFile("Started processing Quote ID: " + tag.UploadQuoteData.QuoteID);

                    // A quote already locked elsewhere is marked as failed and skipped without
                    // trying to lock it.
                    if (m_oAppObject.LocalDataAccess.QuoteIsLocked(tag.UploadQuoteData.QuoteID))
                    {
                        message = Strings.UploadQuotesThreadForm_QuoteLocked;
                        SafeSetItemText(item, message, 1);
                        WriteMessageToLogFile(message);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        // At logoff a failure still sets mbFoundError but leaves
                        // mbContinueWithOutUserClick alone, so closing can go on without a click.
                        if (!m_bCalledDuringLogOff)
                            mbContinueWithOutUserClick = false;
                        continue;
                    }
                    // Failing to take the exclusive lock is handled like the locked case, but
                    // nothing is unlocked later because mbLocked is still false.
                    if (!m_oAppObject.LocalDataAccess.LockQuoteExclusive(tag.UploadQuoteData.QuoteID, lockUserID))
                    {
                        message = Strings.UploadQuotesThreadForm_CannotGetQuoteLock;
                        WriteMessageToLogFile(message);
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        if (!m_bCalledDuringLogOff)
                            mbContinueWithOutUserClick = false;
                        continue;
                    }

                    mbLocked = true;

                    Guid uploadUserID = Guid.Empty;
                    int timeoutValue = 0;
                    // Read again after locking. If the stored process no longer matches the
                    // requested one, the quote is reported as already processed and left alone.
                    QueueBackgroundProcess dbProcess = m_oAppObject.LocalDataAccess.GetQuoteBackgroundProcess(tag.UploadQuoteData.QuoteID, out uploadUserID, out timeoutValue);
                    if (processRequested != dbProcess)
                    {
                        message = Strings.UploadQuotesThreadForm_QuotesAlreadyProcessed;
                        WriteMessageToLogFile(message);
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        if (!m_bCalledDuringLogOff)
                            mbContinueWithOutUserClick = false;
                        continue;
                    }

                    // A null result fails the row; the lock is still released in the finally
                    // block.
                    clsQuotation quotation = m_oAppObject.LocalDataAccess.LoadQuote(tag.UploadQuoteData.QuoteID, true, false, true);
                    if (quotation == null)
                    {
                        message = Strings.UploadQuotesThreadForm_UnableToLoadQuote;
                        WriteMessageToLogFile(message);
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        if (!m_bCalledDuringLogOff)
                            mbContinueWithOutUserClick = false;
                        continue;
                    }

                    // Cancel becomes usable only after the first quote is actually about to be
                    // sent.
                    SafeSetControlEnabled(butCancel, true);

                    // The status text says ordering or uploading to match the request.
                    string progressText = (processRequested == QueueBackgroundProcess.Order)
                                              ? Strings.UploadQuotesThreadForm_Ordering
                                              : Strings.UploadQuotesThreadForm_Uploading;

                    SafeSetItemText(item, progressText, 1);
                    SafeRefresh();

                    bool mbRetVal;
                    if (processRequested == QueueBackgroundProcess.Order)
                    {
                        string OrderError = null;
                        string OrderWarnings = null;
                        int? ErrorLineNumber = null;
                        // The order error, warnings and line number outputs are not read. A
                        // failure only sets the generic failed-to-order message.
                        mbRetVal = quoteOrder.DoOrder(quotation, true, out OrderError, out OrderWarnings, out ErrorLineNumber);
                        if (mbRetVal)
                        {
                            // The duplicate PO check runs when the quote has a PO number, saving
                            // PO on save is enabled, and the header config has a PurchaseOrder
                            // entry with CheckForDuplicate set. It is skipped when the quote is
                            // ordered and that entry has LockIfOrdered. ContainsKey is tested
                            // before the indexer is used.
                            if (!string.IsNullOrEmpty(quotation.PONumber) &&
                            m_oAppObject.AppConfig.StorePONumberONSave &&
                            m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("PurchaseOrder") &&
                            m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].CheckForDuplicate &&
                                //if its ordered order mode and is suppose to be locked then dont check for duplicate.
                                !(quotation.Status == QuoteStatus.Ordered 
                                        && m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].LockIfOrdered))
                            {
                                m_oAppObject.RemoteDataAccess.DuplicatePONumberClass(quotation.PONumber, quotation.ClientID, quotation.UserQuoteNumber);
                            }
                        }
                        else
                        {
                            message = Strings.UploadQuotesThreadForm_FailedToOrderQuote;
                        }
                    }
                    else
                    {
                        var uploadErrorMessages = new List<string>();
                        // On failure every error from the uploader is joined with newlines into
                        // the row's error text.
                        mbRetVal = m_oUploadQuoteToServer.UploadQuoteToServer(quotation.QuotationID, false, ref uploadErrorMessages, m_oAppObject.AppConfig, true);
                        if (!mbRetVal)
                            message = string.Join(Environment.NewLine, uploadErrorMessages);
                        // Runs whether or not the upload succeeded. It copies the server's
                        // last-updated time and the local quote number onto the in-memory
                        // quotation.
                        DateTime lastServerUpdated = DateTime.MinValue;
                        m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(quotation.QuotationID, ref lastServerUpdated);
                        quotation.QuoteNumber = m_oAppObject.LocalDataAccess.GetQuoteNumber(quotation.QuotationID);
                        quotation.LastServerUpdate = lastServerUpdated;
                    }

                    string resultText;
                    if (mbRetVal)
                    {
                        // Only a successful order adds the quote as a smart quote here.
                        if (processRequested == QueueBackgroundProcess.Order)
                            m_oAppObject.LocalDataAccess.AddSmartQuote(quotation, quotation.PIT.gUserID);

                        /*** Cache the quote locally, if appropriate ***/
                        LocalQuoteDirtyBit cQuoteDirtyBit = LocalQuoteDirtyBit.Clean_ClientAndServer;
                        // The quote is cached only in retail mode with data caching allowed and
                        // the cache enabled. A failed cache save lowers the dirty bit from clean
                        // on both sides to Clean_ClientOnly.
                        if (m_oAppObject.AppConfig.RunInRetailMode && m_oAppObject.AppConfig.AllowDataCaching && m_oAppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
                        {
                            if (!m_oAppObject.LocalDataAccess.SaveQuoteToCache(quotation, false))
                                cQuoteDirtyBit = LocalQuoteDirtyBit.Clean_ClientOnly;
                        }

                        m_oAppObject.LocalDataAccess.UpdateQuoteDirtyBit(quotation.QuotationID, cQuoteDirtyBit);

                        // Clearing the stored background process removes the quote from the queue,
                        // so it is not picked up again.
                        if (processRequested != QueueBackgroundProcess.None)
                            m_oAppObject.LocalDataAccess.SetQuoteBackgroundProcess(quotation.QuotationID, QueueBackgroundProcess.None, Guid.Empty);

                        resultText = Strings.UploadQuotesThreadForm_Done;
                        WriteMessageToLogFile(resultText);
                    }
                    else
                    {
                        // With the buttons hidden the row shows "Done" even on failure. The error
                        // is still kept in the tag and the log, and the upload count is increased.
                        resultText = (ShowViewErrorsCancelOKButtons(m_oAppObject)) ? Strings.UploadQuotesThreadForm_Error : Strings.UploadQuotesThreadForm_Done;
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        if (!m_bCalledDuringLogOff)
                            mbContinueWithOutUserClick = false;
                        // Records one more failed attempt for this quote in local data.
                        m_oAppObject.LocalDataAccess.IncreaseUploadCount(quotation.QuotationID);
                        WriteMessageToLogFile(message);
                    }

                    SafeSetItemText(item, resultText, 1);
                    SafeRefresh();
                }
                catch (Exception ee)
                {
                    // Any exception marks only this row as failed. Message, source and stack trace
                    // are stored for the View button, and the loop moves on to the next row.
                    SafeSetItemText(item, Strings.UploadQuotesThreadForm_Error, 1);
                    WriteMessageToLogFile(ee.ToString());
                    tag.ErrorMessage = ee.Message + Environment.NewLine
                         + ee.Source + Environment.NewLine
                         + ee.StackTrace + Environment.NewLine;
                    mbFoundError = true;
                    if (!m_bCalledDuringLogOff)
                        mbContinueWithOutUserClick = false;
                }
                finally
                {
                    // A continue inside the try still runs this finally block, so every quote
                    // locked in this pass is unlocked and the end of its processing is logged.
                    if (mbLocked)
                        m_oAppObject.LocalDataAccess.UnlockQuote(tag.UploadQuoteData.QuoteID, lockUserID);
                    WriteMessageToLogFile("Finished processing Quote ID: " + tag.UploadQuoteData.QuoteID);
                }
            }
        }

        private void ProcessQuotes()
        {
            var quoteServerSave = new QuoteServerSave(m_oAppObject);
            var quoteOrder = new QuoteOrder(m_oAppObject);

            quoteServerSave.ChunkDisableCancel += OnChunkDisableCancel;
            var lockUserID = Guid.NewGuid();

            for (int i = 0; i < SafeGetListViewItemCount(); i++)
            {
                if (Cancel) continue;

                ListViewItem item = SafeGetListViewItem(i);
                var tag = (ListViewItemTag)item.Tag;

                QueueBackgroundProcess processRequested = tag.UploadQuoteData.QueueBackgroundProcess;

                bool mbLocked = false;

                try
                {
                    var message = "";
                    if (m_oAppObject.LocalDataAccess.QuoteIsLocked(tag.UploadQuoteData.QuoteID))
                    {
                        message = "Quote is locked";
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        mbContinueWithOutUserClick = false;
                        continue;
                    }
                    if (!m_oAppObject.LocalDataAccess.LockQuoteExclusive(tag.UploadQuoteData.QuoteID, lockUserID))
                    {
                        message = "Cannot get quote lock";
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        mbContinueWithOutUserClick = false;
                        continue;
                    }

                    mbLocked = true;

                    Guid uploadUserID = Guid.Empty;
                    int timeoutValue = 0;
                    QueueBackgroundProcess dbProcess = m_oAppObject.LocalDataAccess.GetQuoteBackgroundProcess(tag.UploadQuoteData.QuoteID, out uploadUserID, out timeoutValue);
                    if (processRequested != dbProcess)
                    {
                        message = "Quote has already been processed";
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        mbContinueWithOutUserClick = false;
                        continue;
                    }

                    clsQuotation quotation = m_oAppObject.LocalDataAccess.LoadQuote(tag.UploadQuoteData.QuoteID, true, false, true);
                    if (quotation == null)
                    {
                        message = "Error - unable to load quote";
                        SafeSetItemText(item, message, 1);
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        mbContinueWithOutUserClick = false;
                        continue;
                    }

                    SafeSetControlEnabled(butCancel, true);


                    SafeSetItemText(item, processRequested == QueueBackgroundProcess.Order ? "Ordering..." : "Uploading...", 1);
                    SafeRefresh();


                    bool mbRetVal;
                    if (processRequested == QueueBackgroundProcess.Order)
                    {
                        string OrderError = null;
                        string OrderWarnings = null;
                        int? ErrorLineNumber = null;
                        mbRetVal = quoteOrder.DoOrder(quotation, true, out OrderError, out OrderWarnings, out ErrorLineNumber);
                        if (mbRetVal)
                        {
                            if (!string.IsNullOrEmpty(quotation.PONumber) &&
                            m_oAppObject.AppConfig.StorePONumberONSave &&
                            m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("PurchaseOrder") &&
                            m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].CheckForDuplicate &&
                                //if its ordered order mode and is suppose to be locked then dont check for duplicate.
                                !(quotation.Status == QuoteStatus.Ordered && m_oAppObject.AppConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].LockIfOrdered))
                            {
                                m_oAppObject.RemoteDataAccess.DuplicatePONumberClass(quotation.PONumber, quotation.ClientID, quotation.UserQuoteNumber);
                            }
                        }
                        else
                        {
                            message = "Failed to order the quote.";
                        }
                    }
                    else
                    {
                        mbRetVal = quoteServerSave.DoServerSave(quotation, ref message);
                    }

                    string resultText;
                    if (mbRetVal)
                    {
                        if (quotation.Status == QuoteStatus.QuoteTemplate)
                        {
                            var tmpTemplate = new clsTemplate();
                            tmpTemplate = m_oAppObject.LocalDataAccess.GetTemplateByQuoteID(quotation.QuotationID);
                            bool taskStatus = false;
                            m_oAppObject.RemoteDataAccess.SaveTemplate(tmpTemplate, out taskStatus);
                        }
                        m_oAppObject.LocalDataAccess.AddSmartQuote(quotation, quotation.PIT.gUserID);
                        
                        /*** Cache the quote locally, if appropriate ***/
                        LocalQuoteDirtyBit cQuoteDirtyBit = LocalQuoteDirtyBit.Clean_ClientAndServer;
                        if (m_oAppObject.AppConfig.RunInRetailMode && m_oAppObject.AppConfig.AllowDataCaching && m_oAppObject.LocalDataAccess.QuoteCacheOptions.Enabled )
                        {
                            if (!m_oAppObject.LocalDataAccess.SaveQuoteToCache(quotation, false))
                                cQuoteDirtyBit = LocalQuoteDirtyBit.Clean_ClientOnly;
                        }

                        m_oAppObject.LocalDataAccess.UpdateQuoteDirtyBit(quotation.QuotationID, cQuoteDirtyBit);

                        if (processRequested != QueueBackgroundProcess.None)
                            m_oAppObject.LocalDataAccess.SetQuoteBackgroundProcess(quotation.QuotationID, QueueBackgroundProcess.None, Guid.Empty);
                        resultText = "Done";
                    }
                    else
                    {
                        resultText = "Error";
                        tag.ErrorMessage = message;
                        mbFoundError = true;
                        mbContinueWithOutUserClick = false;
                        m_oAppObject.LocalDataAccess.IncreaseUploadCount(quotation.QuotationID);
                    }

                    SafeSetItemText(item, resultText, 1);
                    SafeRefresh();


                }
                catch (Exception ee)
                {
                    SafeSetItemText(item, "Error", 1);
                    tag.ErrorMessage = ee.Message + Environment.NewLine
                         + ee.Source + Environment.NewLine
                         + ee.StackTrace + Environment.NewLine;
                    mbFoundError = true;
                    mbContinueWithOutUserClick = false;
                }
                finally
                {
                    if (mbLocked)
                        m_oAppObject.LocalDataAccess.UnlockQuote(tag.UploadQuoteData.QuoteID, lockUserID);
                }
            }
        }

        /// <summary>
        /// Any row failure makes OK return No instead of OK.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (!mbFoundError)
                DialogResult = DialogResult.OK;
            else
                DialogResult = DialogResult.No;
        }
        private void OnChunkDisableCancel(bool b)
        {
            SafeSetControlEnabled(butCancel, false);
        }


		#endregion
        #region Safe Thread access

        /// <summary>
        /// Invoke blocks until the UI thread runs the helper again. On that thread InvokeRequired
        /// is false, so the second call sets the property directly.
        /// </summary>
        private void SafeSetControlEnabled(Control control, bool enabled)
        {
            if (control.InvokeRequired)
            {
                control.Invoke(new SetControlEnabled(SafeSetControlEnabled), new object[] { control, enabled });
            }
            else
                control.Enabled = enabled;
        }

        private void SafeAddListViewItem(ListViewItem item)
        {
            if (listView1.InvokeRequired)
            {
                listView1.Invoke(new AddListViewItem(SafeAddListViewItem), new object[] { item });
            }
            else
                listView1.Items.Add(item);
        }

        private int SafeGetListViewItemCount()
        {
            if (listView1.InvokeRequired)
            {
                // Invoke returns the delegate's result as object, so it is unboxed back to int.
                object x = listView1.Invoke(new GetListViewItemCount(SafeGetListViewItemCount), new object[] { });
                return (int)x;
            }
            else
                return listView1.Items.Count;
        }

        private ListViewItem SafeGetListViewItem(int index)
        {
            if (listView1.InvokeRequired)
            {
                // The index must be within the list. The ListView indexer is used unchecked once
                // the call is on the UI thread.
                object x = listView1.Invoke(new GetListViewItem(SafeGetListViewItem), new object[] { index });
                return (ListViewItem)x;
            }
            else
                return listView1.Items[index];
        }

        private void SafeSetItemText(ListViewItem item, string text, int subItemNum)
        {
            if (listView1.InvokeRequired)
            {
                // subItemNum 1 is the status column, the only column this form changes after a row
                // is added.
                listView1.Invoke(new SetItemText(SafeSetItemText), new object[] { item, text, subItemNum });
            }
            else
                item.SubItems[subItemNum].Text = text;
        }

        /// <summary>
        /// Refreshes the whole form, not only the list, so button state changes are repainted as
        /// well.
        /// </summary>
        private void SafeRefresh()
        {
            if (this.InvokeRequired)
            {
                this.Invoke(new ThisRefresh(SafeRefresh));
            }
            else
                this.Refresh();
        }

        #endregion

        /// <summary>
        /// establishes a new class to hold the tag values for the listView item
        /// </summary>
        private class ListViewItemTag
        {
            /// <summary>
            /// The quote the row stands for, set once in LoadTable and read back by the processing
            /// loop.
            /// </summary>
            public UploadQuoteData UploadQuoteData;
            /// <summary>
            /// Empty on success. A failure or exception sets it to the text the View button shows.
            /// </summary>
            public string ErrorMessage;
        }

        private void butView_Click(object sender, EventArgs e)
        {
            // Works only with exactly one selected row. The errors row has no tag, so selecting it
            // does nothing.
            if (listView1.SelectedItems.Count == 1)
            {
                var tag = ((ListViewItemTag)listView1.SelectedItems[0].Tag);
                if (tag == null)
                    return;
                var formToDisplayMessage = new FormViewMessage(tag.ErrorMessage);
                formToDisplayMessage.ShowDialog(this);
            }
        }
        public delegate void NoParameterDelegate();

        /// <summary>
        /// Sets the shared flag that the worker loop checks, then sets DialogResult. On a form
        /// shown modally this closes the form, and OnClosing runs.
        /// </summary>
        private void butCancel_Click(object sender, EventArgs e)
        {
            Cancel = true;
            butCancel.Enabled = false;
            DialogResult = DialogResult.Cancel;
        }

        private void UploadQuotesThread_Load(object sender, EventArgs e)
        {
            // Lets callers polling UICreated know that the window now exists.
            UICreated = true;
        }

        /// <summary>
        /// With no hooks configured the upload is allowed; otherwise the hook's answer is returned
        /// to the shared uploader.
        /// </summary>
        private bool BeforeQuoteUpload(clsQuotation quote)
        {
            return m_oProgrammingPoints == null || m_oProgrammingPoints.BeforeQuoteUpload(quote, m_oAppObject);
        }

        private bool AfterQuoteUpload(clsQuotation quote)
        {
            return m_oProgrammingPoints == null || m_oProgrammingPoints.AfterQuoteUpload(quote, m_oAppObject);
        }
	}
}
