/*
 * Lists the current user's locally stored quotes that GetDirtyQuotes returns for the
 * ReadyForOrdering status, and asks whether to upload the checked ones. Loading adds one checked
 * row per quote and stores the quote's ID and background process kind in the row tag; if the
 * configuration says to always upload on logoff, the Yes path runs straight from loading. Yes
 * gathers the checked rows into UploadQuoteData, queues a thread-pool worker and then shows the
 * UploadQuotesThread dialog modally. The worker waits for that dialog's controls, runs the upload
 * and drives the dialog through Invoke. In the Yes path a Cancel from the upload dialog becomes
 * this form's Cancel and anything else becomes OK; No also closes with OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;
using CenterpointUIResources;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;


namespace ZALDETIA.CenterpointUI
{
    public class FormDirtyQuotes : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Passed unchanged to each UploadQuotesThread.
        /// </summary>
        private readonly AProgrammingPoints m_oProgrammingPoints;

        public FormDirtyQuotes(
           System.Drawing.Icon icon
         , ZALDETIA.ApplicationObject.clsApplicationObject AppObject
         , WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints
         )
        {
            // Must run before the width scaling below, which sets the column headers it creates.
            InitializeComponent();

            #region Help
            // F1 or the help button opens the introduction topic from the help file.
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion

            this.Icon = icon;
            m_oAppObject = AppObject;
            m_oProgrammingPoints = programmingPoints;

            //Scale the custom columns to fit into the lists view.
            using (Graphics g = this.CreateGraphics())
            {
                // Widths are given in pixels at 96 DPI and scaled to the screen: at 120 DPI the
                // quote number column becomes 85 × 120 / 96 = 106.25, which rounds to 106.
                colCheckBox.Width = Convert.ToInt32(25.0f * g.DpiX / 96.0f);
                colQuoteNumber.Width = Convert.ToInt32(85.0f * g.DpiX / 96.0f);
                colQuoteName.Width = Convert.ToInt32(247.0f * g.DpiX / 96.0f);
                colProjectName.Width = Convert.ToInt32(312.0f * g.DpiX / 96.0f);
                colUploadFailedCount.Width = Convert.ToInt32(90.0f * g.DpiX / 96.0f);
                colAction.Width = Convert.ToInt32(60.0f * g.DpiX / 96.0f);
            }
        }


        /// <summary>
        /// Returns true without showing any dialog when nothing is checked, so Yes then closes with
        /// OK. Otherwise the worker is queued before ShowDialog because ShowDialog blocks this
        /// thread until the upload dialog closes. The worker polls UICreated in case it starts
        /// before the dialog exists.
        /// </summary>
        private bool UploadQuote()
        {
            List<UploadQuoteData> qtList = new List<UploadQuoteData>();
            bool returnValue = true;
            if (listViewQuotes.CheckedItems.Count > 0)
            {
                //Run upload on a separate thread and block.
                foreach (ListViewItem item in listViewQuotes.CheckedItems)
                {
                    UploadQuoteData uqd = new UploadQuoteData();
                    ListViewItemTag tag = (ListViewItemTag)item.Tag;
                    uqd.QuoteID = tag.QuoteID;
                    // Columns are read by position: 1 is the quote number and 2 the name, as laid
                    // out in LoadData, so any reordering of quoteItems there must be mirrored
                    // here. The ID and process kind come from the tag instead.
                    uqd.QuoteNumber = item.SubItems[1].Text;
                    if(item.SubItems[2]!=null)
                        uqd.QuoteName = item.SubItems[2].Text;
                    uqd.QueueBackgroundProcess = tag.QueueBackgroundProcess;
                    qtList.Add(uqd);
                }
                UploadQuotesThread uploadQuotesThread = new UploadQuotesThread(this.Icon, m_oAppObject, qtList, m_oProgrammingPoints, true);
                // PropagateCulture makes the worker run under this thread's culture.
                ThreadPool.QueueUserWorkItem(PropagateCulture(WorkThreadUploadQuotes), uploadQuotesThread);
                DialogResult uploadResult = uploadQuotesThread.ShowDialog();
                uploadQuotesThread.Dispose();
                uploadQuotesThread = null;
                // Only Cancel counts as failure; any other result from the dialog lets Yes close
                // with OK.
                if (uploadResult == DialogResult.Cancel)
                {
                    returnValue = false;
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Loads quote information, project information, and project delivery status information into 
        /// the list view.
        /// </summary>
        private void LoadData()
        {
            // The list is cleared and refilled on each call, so running this again does not
            // duplicate rows.
            List<Guid> quoteidList = m_oAppObject.LocalDataAccess.GetDirtyQuotes((int)ZALDETIA.CommonLibrary.Quotation.QuoteStatus.ReadyForOrdering, true, m_oAppObject.User.UserID);

            this.listViewQuotes.BeginUpdate();
            listViewQuotes.Items.Clear();

            foreach (Guid quoteid in quoteidList)
            {
                string quoteName = "";
                string quoteProjectName = "";
                int numberOfDrops = 0;
                int numberOfDeliveredDrops = 0;
                ZALDETIA.CommonLibrary.Quotation.QuoteStatus quoteStatus = ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None;
                ZALDETIA.CommonLibrary.Quotation.QuoteLocations quoteLocationsCreatedAt = default(ZALDETIA.CommonLibrary.Quotation.QuoteLocations);
                string strQuoteNumber = "";
                ZALDETIA.CommonLibrary.Quotation.QuoteErrors quoteErrors = default(ZALDETIA.CommonLibrary.Quotation.QuoteErrors);
                QueueBackgroundProcess queueBackgroundProcess = QueueBackgroundProcess.None;

                m_oAppObject.LocalDataAccess.GetQuoteDataForSingleQuote(
                    quoteid, ref quoteName, ref quoteProjectName, ref quoteStatus
                  , ref quoteLocationsCreatedAt, ref strQuoteNumber, ref quoteErrors
                  , ref numberOfDeliveredDrops, ref numberOfDrops, ref queueBackgroundProcess
                   );

                // Column 0 stays empty beside the checkbox. The action shows "Order" only for
                // Order, and every other process kind shows "Save".
                string[] quoteItems = { "", strQuoteNumber, quoteName, quoteProjectName, numberOfDeliveredDrops.ToString(),
                                        queueBackgroundProcess == QueueBackgroundProcess.Order ? "Order":"Save" };
                // Each row gets a fixed 8.25 pt Microsoft Sans Serif font and the system window
                // colours.
                ListViewItem newQuoteLVI = new ListViewItem(quoteItems, -1
                 , SystemColors.WindowText, SystemColors.Window, new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0))));
                // The tag carries what UploadQuote needs but cannot read from the visible text:
                // the quote ID and the process kind.
                ListViewItemTag tagItem = new ListViewItemTag();
                tagItem.QueueBackgroundProcess = queueBackgroundProcess;
                tagItem.QuoteID = quoteid;
                newQuoteLVI.Tag = tagItem;
                // Rows start checked, so Yes uploads every listed quote unless the user unchecks
                // some.
                newQuoteLVI.Checked = true;
                listViewQuotes.Items.Add(newQuoteLVI);
            }
            listViewQuotes.EndUpdate();
            this.Refresh();

            //Check the app setting - just want to call the yes button directly once this form is loaded.
            if (m_oAppObject != null && m_oAppObject.AppConfig.AlwaysUploadQuotesToServerOnLogoff == true)
            {
                // The null sender and args are harmless because butYes_Click does not read them;
                // this runs inside Load, before FormDirtyQuotes_Load formats the captions.
                this.butYes_Click(null, null);
            }
        }

        /// <summary>
        /// Wraps the specified action in a delegate that runs it under the calling thread's culture and UI culture.
        /// </summary>
        private static WaitCallback PropagateCulture(WaitCallback action)
        {
            // Both cultures are captured on the calling thread when the wrapper is built, not when
            // the pool thread runs it. Each run of the returned delegate applies them before
            // calling action, so formatting and resource lookup in the upload match the UI.
            CultureInfo currentCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
            CultureInfo currentUiCulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

            return delegate(object x)
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = currentCulture;
                System.Threading.Thread.CurrentThread.CurrentUICulture = currentUiCulture;
                action(x);
            };
        }

        /// <summary>
        /// Runs on a pool thread while the UI thread waits in ShowDialog. It checks up to 20 times
        /// at 100 ms (about 2 seconds) for the dialog to report UICreated. If it never does,
        /// RunDelegateOnThreadedUI skips the init call but RunUpload still runs. The finally block
        /// enables the dialog's cancel button and, when ContinueWithOutUserClick is set, invokes
        /// the finish delegate; this also happens after the ThreadAbortException return.
        /// </summary>
        private void WorkThreadUploadQuotes(object o)
        {
            UploadQuotesThread cThreadedDialog = o as UploadQuotesThread;

            // The delegates are bound to the dialog instance up front so they can be marshalled to
            // the dialog's thread through Invoke.
            UploadQuotesThread.NoParameterDelegate oInitDelegate = cThreadedDialog.InitializeByDelegateOnly;
            UploadQuotesThread.NoParameterDelegate oFinalizeDelegate = cThreadedDialog.FinishByDelegateOnly;
            UploadQuotesThread.UpdateControlDelegateBool oButtonSwitchDelegate = cThreadedDialog.SetCancelButtonEnabledProperty;
            try
            {
                // Wait for the Dialog that was just created on another thread to finish creating it's controls
                // and for 2 seconds - A thread spin wait if you will
                for (int index = 0; index < 20; index++)
                {
                    if ((cThreadedDialog.UICreated == true))
                        break;

                    System.Threading.Thread.Sleep(100);
                    Application.DoEvents();
                }

               RunDelegateOnThreadedUI(cThreadedDialog, oInitDelegate, null, true);
               cThreadedDialog.RunUpload();   
                
            }
            catch (ThreadAbortException) //You get this in thread when one of it's children explodes.
            {
                return;
            }
            finally
            {
                if (cThreadedDialog != null)
                {
                    //Wait till Processing is done before enabling the cancel button??
                    RunDelegateOnThreadedUI(cThreadedDialog, oButtonSwitchDelegate, new object[] { true }, true);

                    if (cThreadedDialog.ContinueWithOutUserClick == true)
                    {
                        RunDelegateOnThreadedUI(cThreadedDialog, oFinalizeDelegate, null, true);
                    }
                }
            }
        }

        /// <summary>
        /// Marshals a delegate onto the dialog's UI thread, and does nothing when the dialog has
        /// not reported UICreated or its Cancel flag is set. With runAysnc true it uses Invoke,
        /// which waits for the delegate to finish; with false it uses BeginInvoke, which returns at
        /// once. When options is not null it is passed as the delegate's arguments, for example {
        /// true } for SetCancelButtonEnabledProperty.
        /// </summary>
        private void RunDelegateOnThreadedUI(UploadQuotesThread threadedDialog, System.Delegate inputDelegate, object[] options, bool runAysnc)
        {
            if ((threadedDialog.UICreated == true))
            {
                if ((threadedDialog.Cancel == false))
                {
                    if (options != null)
                    {
                        if (runAysnc == true)
                            threadedDialog.Invoke(inputDelegate, options);
                        else
                            threadedDialog.BeginInvoke(inputDelegate, options);

                    }
                    else if (runAysnc == true)
                        threadedDialog.Invoke(inputDelegate);
                    else
                        threadedDialog.BeginInvoke(inputDelegate);
                }
            }
        }

        /// <summary>
        /// LoadData runs first, so the rows exist, and any automatic upload has already run, before
        /// the caption, header and column texts are filled in. Each of those texts is used as a
        /// format string with the configured quote names.
        /// </summary>
        private void FormDirtyQuotes_Load(object sender, EventArgs e)
        {
            LoadData();
            this.Text = String.Format(this.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.colQuoteNumber.Text = String.Format(this.colQuoteNumber.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.colQuoteName.Text = String.Format(this.colQuoteName.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.lblHeaderMessage.Text = String.Format(this.lblHeaderMessage.Text, m_oAppObject.AppConfig.SystemNameRetailQuotePlural);
        }

        /// <summary>
        /// Also called directly from LoadData with null arguments; setting DialogResult on a modal
        /// form closes it.
        /// </summary>
        private void butYes_Click(object sender, EventArgs e)
        {
                    if (UploadQuote())
                    {
                        DialogResult = DialogResult.OK;
                    }
                    else
                    {
                        DialogResult = DialogResult.Cancel;
                    }

        }

        /// <summary>
        /// InitializeComponent never assigns components here, so it stays null and only the base
        /// dispose runs.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The list has check boxes and six columns, in the order LoadData fills them. No has
        /// DialogResult OK, so it closes the form with OK without uploading.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDirtyQuotes));
            this.pnlTop = new System.Windows.Forms.Panel();
            this.lblHeaderMessage = new System.Windows.Forms.Label();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.butYes = new System.Windows.Forms.Button();
            this.butNo = new System.Windows.Forms.Button();
            this.pnlQuoteListView = new System.Windows.Forms.Panel();
            this.listViewQuotes = new System.Windows.Forms.ListView();
            this.colCheckBox = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colQuoteNumber = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colQuoteName = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colProjectName = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colUploadFailedCount = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.colAction = ((System.Windows.Forms.ColumnHeader)(new System.Windows.Forms.ColumnHeader()));
            this.pnlTop.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlQuoteListView.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.lblHeaderMessage);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // lblHeaderMessage
            // 
            resources.ApplyResources(this.lblHeaderMessage, "lblHeaderMessage");
            this.lblHeaderMessage.Name = "lblHeaderMessage";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.butYes);
            this.pnlBottom.Controls.Add(this.butNo);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // butYes
            // 
            resources.ApplyResources(this.butYes, "butYes");
            this.butYes.Name = "butYes";
            this.butYes.Click += new System.EventHandler(this.butYes_Click);
            // 
            // butNo
            // 
			resources.ApplyResources(this.butNo, "butNo");
			this.butNo.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.butNo.Name = "butNo";
   
            // 
            // pnlQuoteListView
            // 
            this.pnlQuoteListView.Controls.Add(this.listViewQuotes);
            resources.ApplyResources(this.pnlQuoteListView, "pnlQuoteListView");
            this.pnlQuoteListView.Name = "pnlQuoteListView";
            // 
            // listViewQuotes
            // 
            this.listViewQuotes.CheckBoxes = true;
            this.listViewQuotes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colCheckBox,
            this.colQuoteNumber,
            this.colQuoteName,
            this.colProjectName,
            this.colUploadFailedCount,
            this.colAction});
            resources.ApplyResources(this.listViewQuotes, "listViewQuotes");
            this.listViewQuotes.FullRowSelect = true;
            this.listViewQuotes.Name = "listViewQuotes";
            this.listViewQuotes.UseCompatibleStateImageBehavior = false;
            this.listViewQuotes.View = System.Windows.Forms.View.Details;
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
            // colUploadFailedCount
            // 
            resources.ApplyResources(this.colUploadFailedCount, "colUploadFailedCount");
            // 
            // colAction
            // 
            resources.ApplyResources(this.colAction, "colAction");
            // 
            // FormDirtyQuotes
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlQuoteListView);
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlTop);
            this.Name = "FormDirtyQuotes";
            this.Load += new System.EventHandler(this.FormDirtyQuotes_Load);
            this.pnlTop.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.pnlQuoteListView.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlQuoteListView;
        private System.Windows.Forms.Label lblHeaderMessage;
        private System.Windows.Forms.ListView listViewQuotes;
        private System.Windows.Forms.ColumnHeader colQuoteNumber;
        private System.Windows.Forms.ColumnHeader colQuoteName;
        private System.Windows.Forms.ColumnHeader colProjectName;
        private System.Windows.Forms.ColumnHeader colUploadFailedCount;
        private System.Windows.Forms.Button butYes;
        private System.Windows.Forms.Button butNo;
        private System.Windows.Forms.ColumnHeader colAction;
        private System.Windows.Forms.ColumnHeader colCheckBox;


        /// <summary>
        /// Per-row data for UploadQuote: the quote ID and the queued process kind, which shows as
        /// "Order" for Order and as "Save" for every other kind.
        /// </summary>
        private class ListViewItemTag
        {
            public Guid QuoteID;
            public QueueBackgroundProcess QueueBackgroundProcess;
            public ListViewItemTag() 
            { }
        }

    }
}
