/*
 * Lists the current user's locally changed quotes in a checkbox list view and uploads the ones the
 * user checks. LoadData builds one row per quote and stores the quote's ID and queued background
 * action in a ListViewItemTag. UploadQuote reads those tags back from the checked rows and hands
 * the list to an UploadQuotesThread dialog. It then starts WorkThreadUploadQuotes on a thread-pool
 * thread and shows that dialog modally. The worker waits for the dialog's window, runs the upload
 * and sends dialog updates through RunDelegateOnThreadedUI; once the dialog closes, the list is
 * rebuilt.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;
using System.Drawing;

using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
    public class UploadQuotes : System.Windows.Forms.Form
    {
        #region Help functionality

        /// <summary>
        /// Gives the form a help button and links it to the topic below in the compiled help file.
        /// </summary>
        private HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Upload_Quotes_Form.htm";

		#endregion Help functionality

        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader colQuoteNumber;
        private System.Windows.Forms.ColumnHeader colQuoteName;
        private System.Windows.Forms.ColumnHeader colProjectName;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button butClose;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButtonUpload;
        private System.Windows.Forms.ColumnHeader colFailedCount;
        private Button buttonCheckAll;
        private ColumnHeader colAction;
        private ColumnHeader colCheckBox;

        // This is a reference to the client side ApplicationObject
        private clsApplicationObject oAppObject;
        /// <summary>
        /// Not used by this form itself; it is passed on unchanged to each UploadQuotesThread
        /// dialog.
        /// </summary>
        private readonly AProgrammingPoints m_oProgrammingPoints;


        public UploadQuotes(System.Drawing.Icon icon, clsApplicationObject AppObject, AProgrammingPoints programmingPoints)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            //
            // Wire up functionality specific to this form
            //
            hpHelpProvider = new HelpProvider();
            // HelpButton shows the caption help button, and with the keyword and Topic navigator
            // set, asking for help opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oProgrammingPoints = programmingPoints;
            oAppObject = AppObject;
            this.Icon = icon;
        }


        protected override void Dispose(bool disposing)
        {
            if(disposing)
            {
                if( components != null )
                    components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UploadQuotes));
            this.panel1 = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonUpload = new System.Windows.Forms.ToolStripButton();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.colCheckBox = new System.Windows.Forms.ColumnHeader();
            this.colQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.colQuoteName = new System.Windows.Forms.ColumnHeader();
            this.colProjectName = new System.Windows.Forms.ColumnHeader();
            this.colFailedCount = new System.Windows.Forms.ColumnHeader();
            this.colAction = new System.Windows.Forms.ColumnHeader();
            this.panel3 = new System.Windows.Forms.Panel();
            this.butClose = new System.Windows.Forms.Button();
            this.buttonCheckAll = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.toolStrip1);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // toolStrip1
            // 
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonUpload});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripButtonUpload
            // 
            resources.ApplyResources(this.toolStripButtonUpload, "toolStripButtonUpload");
            this.toolStripButtonUpload.Name = "toolStripButtonUpload";
            this.toolStripButtonUpload.Click += new System.EventHandler(this.toolStripButtonUpload_Click);
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listView1);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listView1
            // 
            this.listView1.CheckBoxes = true;
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colCheckBox,
            this.colQuoteNumber,
            this.colQuoteName,
            this.colProjectName,
            this.colFailedCount,
            this.colAction});
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.FullRowSelect = true;
            this.listView1.Name = "listView1";
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // colCheckBox
            // 
            resources.ApplyResources(this.colCheckBox, "colCheckBox");
            // 
            // colQuoteNumber
            // 
            resources.ApplyResources(this.colQuoteNumber, "colQuoteNumber");
            // 
            // colQuoteName
            // 
            resources.ApplyResources(this.colQuoteName, "colQuoteName");
            // 
            // colProjectName
            // 
            resources.ApplyResources(this.colProjectName, "colProjectName");
            // 
            // colFailedCount
            // 
            resources.ApplyResources(this.colFailedCount, "colFailedCount");
            // 
            // colAction
            // 
            resources.ApplyResources(this.colAction, "colAction");
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.buttonCheckAll);
            this.panel3.Controls.Add(this.butClose);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // butClose
            // 
            resources.ApplyResources(this.butClose, "butClose");
            this.butClose.Name = "butClose";
            this.butClose.Click += new System.EventHandler(this.butClose_Click);
            // 
            // buttonCheckAll
            // 
            resources.ApplyResources(this.buttonCheckAll, "buttonCheckAll");
            this.buttonCheckAll.Name = "buttonCheckAll";
            this.buttonCheckAll.Click += new System.EventHandler(this.buttonCheckAll_Click);
            // 
            // UploadQuotes
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "UploadQuotes";
            this.Load += new System.EventHandler(this.UploadQuotes_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);

		}
        #endregion

        void UploadQuotes_Load(object sender, EventArgs e)
        {
            LoadData();

            // The resource texts act as format strings, so their placeholder takes the configured
            // plural or singular quote name.
            this.Text = string.Format(this.Text, oAppObject.AppConfig.SystemNameRetailQuotePluralCaps);
            colQuoteNumber.Text = string.Format(colQuoteNumber.Text, oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            colQuoteName.Text = string.Format(colQuoteName.Text, oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
        }

        private void UploadQuote()
        {
            List<UploadQuoteData> listLocalQuotes = new List<UploadQuoteData>();

            // With no rows checked, nothing happens and no dialog is shown.
            if (listView1.CheckedItems.Count > 0)
            {
                foreach( ListViewItem itm in this.listView1.CheckedItems )
                {
                    UploadQuoteData localQuote = new UploadQuoteData();
                    // Every row is created in LoadData with a ListViewItemTag, so this cast
                    // matches what LoadData stored.
                    ListViewItemTag itmTag = (ListViewItemTag)itm.Tag;

                    localQuote.QuoteID = itmTag.QuoteID;
                    // Sub-item 0 is the empty checkbox column, so index 1 holds the quote number
                    // and index 2 holds the name.
                    localQuote.QuoteNumber = itm.SubItems[1].Text;
                    if (itm.SubItems[2] != null)
                    {
                        localQuote.QuoteName = itm.SubItems[2].Text;
                    }
                    localQuote.QueueBackgroundProcess = itmTag.QueueBackgroundProcess;

                    listLocalQuotes.Add(localQuote);
                }

                UploadQuotesThread threadDialog = new UploadQuotesThread(this.Icon, this.oAppObject, listLocalQuotes, m_oProgrammingPoints, false);

                // The worker is queued before ShowDialog because ShowDialog blocks this thread
                // until the dialog closes. The worker therefore cannot assume the dialog's window
                // exists yet, which is why it waits for UICreated.
                ThreadPool.QueueUserWorkItem(new WaitCallback(WorkThreadUploadQuotes), threadDialog);
                threadDialog.ShowDialog();
                // Runs only after the modal dialog has closed.
                threadDialog.Dispose();
                threadDialog = null;

                // Rebuilds the rows from local data so the list matches the state left by the
                // upload.
                LoadData();
            }

        }

        #region WaitCallback Thread Helper Functions
        void WorkThreadUploadQuotes(object o)
        {
            // This is the dialog object passed in by QueueUserWorkItem in UploadQuote.
            UploadQuotesThread threadDialog = o as UploadQuotesThread;

            UploadQuotesThread.NoParameterDelegate initializeDialogDelegate = new UploadQuotesThread.NoParameterDelegate(threadDialog.InitializeByDelegateOnly);
            UploadQuotesThread.NoParameterDelegate finishDialogDelegate = new UploadQuotesThread.NoParameterDelegate(threadDialog.FinishByDelegateOnly);
            UploadQuotesThread.UpdateControlDelegateBool setCancelButtonEnabledPropertyDelegate = new UploadQuotesThread.UpdateControlDelegateBool(threadDialog.SetCancelButtonEnabledProperty);
            try
            {
                //Wait for dialog to show before starting thread actions
                for (int i = 0; i < 20; i++)
                {
                    // Polls up to 20 times, 100 ms apart, so about two seconds. If UICreated never
                    // turns true, the loop simply ends and RunDelegateOnThreadedUI skips the
                    // delegate calls that follow.
                    if (threadDialog.UICreated)
                        break;
                    else
                    {
                        Thread.Sleep(100);
                        Application.DoEvents();
                    }
                }

                // The initialize delegate runs on the dialog's own thread before RunUpload starts
                // its work here on the pool thread.
                RunDelegateOnThreadedUI(threadDialog, initializeDialogDelegate, null, true);
                threadDialog.RunUpload();
            }
            catch (ThreadAbortException)
            {
                // Do not display message box; just exit loop and end wait callback thread
            }
            finally
            {   //Execute when ThreadAbortException is thrown OR the run method is completed
                // This runs after RunUpload returns or after the thread is aborted. It re-enables
                // the dialog's cancel button, and it finishes the dialog automatically only when
                // ContinueWithOutUserClick is set; otherwise the dialog stays open for the user.
                if (threadDialog != null)
                {
                    // The single boolean argument matches the UpdateControlDelegateBool signature;
                    // true enables the button.
                    object[] parameters1 = new object[1];
                    parameters1[0] = true;
                    RunDelegateOnThreadedUI(threadDialog, setCancelButtonEnabledPropertyDelegate, parameters1, true);
                    if (threadDialog.ContinueWithOutUserClick)
                    {
                        RunDelegateOnThreadedUI(threadDialog, finishDialogDelegate, null, true);
                    }
                }
            }
        }


        //This delegate runs all the delegates for the UploadQuotesThread class
        void RunDelegateOnThreadedUI(UploadQuotesThread threadedDialog, Delegate inputDelegate, object[] options, bool runAysnc)
        {
            // Nothing runs when the dialog's window has not been created or the user has
            // cancelled, and the caller gets no error.
            if (threadedDialog.UICreated && !threadedDialog.Cancel)
            {
                if (options != null)
                {
                    // With runAysnc true, Invoke waits until the delegate has finished on the
                    // dialog's thread; with false, BeginInvoke posts the delegate and returns at
                    // once.
                    if (runAysnc == true)
                    {
                        threadedDialog.Invoke(inputDelegate, options);
                    }
                    else
                    {
                        threadedDialog.BeginInvoke(inputDelegate, options);
                    }
                }
                else
                {
                    if (runAysnc == true)
                    {
                        threadedDialog.Invoke(inputDelegate);
                    }
                    else
                    {
                        threadedDialog.BeginInvoke(inputDelegate);
                    }
                }
            }
        }
        #endregion WaitCallback Thread Helper Functions

        private void LoadData()
        {

            // Fetches the IDs of the quotes shown in the list, scoped to the signed-in user's ID;
            // the other arguments are passed as they stand.
            List<Guid> localQuotesToUpload = this.oAppObject.LocalDataAccess.GetDirtyQuotes(1, true, this.oAppObject.User.UserID);
            // Turns off redrawing while the list is cleared and refilled, so it repaints once at
            // EndUpdate.
            listView1.BeginUpdate();
            this.listView1.Items.Clear();
            foreach (Guid quoteID in localQuotesToUpload)
            {
                string quoteName = "";
                string projectName = "";
                int failedCount = 0;
                int processCount = 0;
                QuoteStatus quoteStatus = QuoteStatus.None;
                string quoteNumber = "";
                QuoteErrors quoteErrors = QuoteErrors.None;
                QuoteLocations quoteLocation = QuoteLocations.Undefined;
                QueueBackgroundProcess queueProcess = QueueBackgroundProcess.None;

                // Each ref local is filled for this quote; any value the call leaves unset keeps
                // the default set above.
                oAppObject.LocalDataAccess.GetQuoteDataForSingleQuote(quoteID, ref quoteName, ref projectName, ref quoteStatus, ref quoteLocation, ref quoteNumber, ref quoteErrors, ref failedCount, ref processCount, ref queueProcess);

                // The leading empty string fills the checkbox column. Any value other than
                // ConvertToOrder, including None, is shown as "Save".
                ListViewItem li = new ListViewItem(new string[] {
                    "",
                    quoteNumber,
                    quoteName,
                    projectName,
                    processCount.ToString(),
                    queueProcess == QueueBackgroundProcess.ConvertToOrder ? "Order" : "Save" }, -1,
                    System.Drawing.SystemColors.WindowText, System.Drawing.SystemColors.Window,
                    new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))));

                // The row text does not carry the quote ID, so the tag keeps it, together with the
                // queued action, for UploadQuote to read back.
                ListViewItemTag tag = new ListViewItemTag();
                tag.QuoteID = quoteID;
                tag.QueueBackgroundProcess = queueProcess;
                li.Tag = tag;

                this.listView1.Items.Add(li);
            }
            listView1.EndUpdate();
            this.Refresh();
        }

        private void butClose_Click(object sender, EventArgs e)
        {
            // Setting DialogResult on a form shown modally closes it.
            this.DialogResult = DialogResult.OK;
        }

        private void toolStripButtonUpload_Click(object sender, EventArgs e)
        {
            this.UploadQuote();
        }

        /// <summary>
        /// Per-row data attached to each ListViewItem.Tag; LoadData writes it and UploadQuote reads
        /// it.
        /// </summary>
        class ListViewItemTag
        {
            public Guid QuoteID;
            public QueueBackgroundProcess QueueBackgroundProcess;
        }

        private void buttonCheckAll_Click(object sender, EventArgs e)
        {
            // Only checks rows and never unchecks them, so to upload fewer quotes the user
            // unchecks rows afterwards.
            foreach (ListViewItem item in this.listView1.Items)
            {
                item.Checked = true;
            }
        }
    }
}
