/*
 * Shows a modal status form that applies a global series change to each line item master in the
 * change options, one list-view row per line. On load it fills the rows and starts a background
 * worker, which calls ApplyGlobalChangeSeriesToLIM for each line in order. That method pushes row
 * updates back to the UI thread through Invoke, and applies the change either through a local
 * CallConfigurator or through a per-brand configurator reached by XML serialization, depending on
 * GlobalChangesContext. When the worker completes, the form closes itself on cancel or on an
 * error-free run without the additional-info setting. Otherwise it stays open so the user can read
 * messages and re-run selected lines through btChange. Success, iCurrentRow, FormHasBeenClosed and
 * BackgroundThreadFinished are written from both the worker and the UI thread, and callers read
 * WasCanceled, Success and AffectedLineItemMasters after ShowDialog returns.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;

namespace ZALDETIA.GlobalChanges
{
    public class GlobalChangesSeriesStatus : System.Windows.Forms.Form
    {
        private System.Windows.Forms.ImageList imageList1;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butViewError;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.Button btChange;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic wired into the HelpProvider in the constructor, so the form's help
        /// button opens this page.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Global_Changes/Global_Change_Series_Status_Form.htm";
        /// <summary>
        /// Row most recently written by UpdateRowByDelegateOnly, which follows the worker from line
        /// to line; butCancel_Click writes its canceling message to this row.
        /// </summary>
        private int iCurrentRow;

        #region Generated Code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GlobalChangesSeriesStatus));
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.butCancel = new System.Windows.Forms.Button();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.butOK = new System.Windows.Forms.Button();
            this.butViewError = new System.Windows.Forms.Button();
            this.btChange = new System.Windows.Forms.Button();
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.SuspendLayout();
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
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
            this.columnHeader2,
            this.columnHeader1});
            this.listView1.FullRowSelect = true;
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listView1.LargeImageList = this.imageList1;
            resources.ApplyResources(this.listView1, "listView1");
            this.listView1.Name = "listView1";
            this.listView1.ShowItemToolTips = true;
            this.listView1.SmallImageList = this.imageList1;
            this.listView1.UseCompatibleStateImageBehavior = false;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.SelectedIndexChanged += new System.EventHandler(this.listView1_SelectedIndexChanged);
            this.listView1.DoubleClick += new System.EventHandler(this.listView1_DoubleClick);
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butViewError
            // 
            resources.ApplyResources(this.butViewError, "butViewError");
            this.butViewError.Name = "butViewError";
            this.butViewError.Click += new System.EventHandler(this.butViewError_Click);
            // 
            // btChange
            // 
            resources.ApplyResources(this.btChange, "btChange");
            this.btChange.Name = "btChange";
            this.btChange.UseVisualStyleBackColor = true;
            this.btChange.Click += new System.EventHandler(this.btChange_Click);
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerSupportsCancellation = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            // 
            // GlobalChangesSeriesStatus
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ControlBox = false;
            this.Controls.Add(this.btChange);
            this.Controls.Add(this.butViewError);
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.listView1);
            this.Controls.Add(this.butCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "GlobalChangesSeriesStatus";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.GlobalChangesSeriesStatus_Load);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The same lock guards the CancelAsync request in OnClosing, so disposal and the
            // cancel request do not interleave.
            lock (this)
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Private Properties
        /// <summary>
        /// Set in OnClosing; RunWorkerCompleted checks it and leaves DialogResult and the buttons
        /// alone once the form is closing.
        /// </summary>
        private bool FormHasBeenClosed { get; set; }
        private GlobalSeriesChangeOptions ChangeOptions { get; set; }
        private clsQuotation Quote { get; set; }
        private clsApplicationObject AppObject { get; set; }
        private bool KeepCustomDealerPricing { get; set; }
        private bool KeepCustomCustomerPricing { get; set; }
        private ConfiguratorStruct ConfiguratorStruct { get; set; }
        private CallConfigurator CallConfigurator { get; set; }
        /// <summary>
        /// Decides whether line-level logic runs for each line; single-line reruns also turn it off
        /// for lines already in AffectedLineItemMasters.
        /// </summary>
        private bool DoUpdateLinesLogic { get; set; }
        /// <summary>
        /// Set only in RunWorkerCompleted; SelectedIndexChanged uses it to keep btChange disabled
        /// while the worker is still running.
        /// </summary>
        private bool BackgroundThreadFinished { get; set; }
        private AProgrammingPoints ProgrammingPoints { get; set; }
        #endregion
        #region Public Properties
        /// <summary>
        /// Passed to GlobalChangesHelper.AfterApplySeriesChangeToSpecificLine after each line, and
        /// checked by RunUpdateSeriesChangeSingleLine when it decides on line-level logic.
        /// </summary>
        public List<Guid> AffectedLineItemMasters { get; private set; }
        /// <summary>
        /// Only read in the non-ClientLocal path, keyed by the line's BrandID. If it was not set,
        /// or the brand is missing, the exception lands in the per-line catch and is recorded as
        /// that line's error.
        /// </summary>
        public Dictionary<int, IConfigurator> ConfiguratorsByBrand { private get; set; }
        private CultureInfo CultureInfo { get; set; }
        private GlobalChangesContext GlobalChangesContext { get; set; }
        /// <summary>
        /// This should be checked right after ShowDialog() to determine if the status form was canceled.
        /// </summary>
        public bool WasCanceled { get; private set; }
        /// <summary>
        /// This should be checked right after ShowDialog() to determine if every single update was successful.
        /// </summary>
        public bool Success { get; private set; }
        #endregion

        public GlobalChangesSeriesStatus(GlobalSeriesChangeOptions ChangeOptions, clsQuotation Quote, clsApplicationObject AppObject, bool KeepCustomDealerPricing, bool KeepCustomCustomerPricing, ConfiguratorStruct ConfiguratorStruct, CultureInfo CultureInfo, GlobalChangesContext GlobalChangesContext, bool DoUpdateLinesLogic, Icon FormIcon, AProgrammingPoints ProgrammingPoints)
        {
            this.ChangeOptions = ChangeOptions;
            this.Quote = Quote;
            this.AppObject = AppObject;
            this.KeepCustomDealerPricing = KeepCustomDealerPricing;
            this.KeepCustomCustomerPricing = KeepCustomCustomerPricing;
            this.ConfiguratorStruct = ConfiguratorStruct;
            this.CultureInfo = CultureInfo;
            this.GlobalChangesContext = GlobalChangesContext;
            this.DoUpdateLinesLogic = DoUpdateLinesLogic;
            this.AffectedLineItemMasters = new List<Guid>();
            this.ProgrammingPoints = ProgrammingPoints;

            // We only need to make a call configurator for the local configurator, remote gets done
            // as a programming point. We individually create the configurator struct hash table because it gets modified
            // later in the CallConfigurator's constructor and we don't want it to also change the value GetAllConfigurators uses.
            if (this.GlobalChangesContext == GlobalChangesContext.ClientLocal)
            {
                Hashtable hashConfiguratorStruct = new Hashtable();
                // Hashtable.Add throws if two configurator structs share a ConfiguratorID, so the
                // IDs returned here must be distinct.
                List<ConfiguratorStruct> configuratorStructs = AppObject.LocalDataAccess.GetAllConfigurators(true, false); ;
                foreach (ConfiguratorStruct configStruct in configuratorStructs)
                {
                    hashConfiguratorStruct.Add(configStruct.ConfiguratorID, configStruct);
                }
                this.CallConfigurator = new CallConfigurator(this.ConfiguratorStruct, AppObject, ProgrammingPoints, Quote, hashConfiguratorStruct);
            }
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            //
            // set up help
            //
            hpHelpProvider = new HelpProvider();
            // Help settings are applied after InitializeComponent, so they act on the finished
            // form.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // The caller's icon is reused by the message forms opened from this form, which are
            // given this.Icon.
            this.Icon = FormIcon;
        }

        /// <summary>
        /// The flag is set before cancellation is requested, so a completion that arrives
        /// afterwards skips its UI work. The worker only notices the cancel at its next loop check,
        /// so the current line still finishes.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            FormHasBeenClosed = true;
            lock (this)
            {
                if (backgroundWorker1.IsBusy)
                {
                    backgroundWorker1.CancelAsync();
                }
            }
            base.OnClosing(e);
        }

        #region Events
        /// <summary>
        /// Disabling the button stops a second cancel. WasCanceled is set even when the worker is
        /// idle, and RunWorkerCompleted folds it into its close decision.
        /// </summary>
        private void butCancel_Click(object sender, EventArgs e)
        {
            this.butCancel.Enabled = false;
            WasCanceled = true;
            if (this.backgroundWorker1.IsBusy)
            {
                this.backgroundWorker1.CancelAsync();
                // Runs directly because the click is already on the UI thread. Type 0 resets the
                // row to image 0 while the worker winds down.
                this.UpdateRowByDelegateOnly(this.iCurrentRow, "Canceling, please wait...", 0, null, "Canceling", "Canceling, please wait...", string.Empty);
            }
        }

        /// <summary>
        /// The rows must exist before the worker starts, because every status update looks its row
        /// up by index in listView1.Items.
        /// </summary>
        void GlobalChangesSeriesStatus_Load(object sender, EventArgs e)
        {
            LoadListview();
            this.backgroundWorker1.RunWorkerAsync();
        }

        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            this.BackgroundThreadFinished = true;
            bool hasError = false;
            // When the worker ended with e.Cancel set, reading e.Result throws
            // InvalidOperationException, so the error flag is only read for a completed run. A
            // run that threw counts as an error without reading e.Result, which throws too.
            if (!e.Cancelled)
            {
                hasError = e.Error != null || ((BackgroundGlobalChangeResult)e.Result).bError;
            }
            if (!this.FormHasBeenClosed)
            {
                // Combines the user's cancel with a cancel the worker reported through e.Cancel.
                WasCanceled = WasCanceled || e.Cancelled;
                // Closes when canceled, or when no line failed and the additional-info setting is
                // off. For example, a run with one failed line keeps the form open with OK enabled
                // so the errors can be read.
                if (WasCanceled || (!hasError && !AppObject.AppConfig.GlobalSeriesChangeShowAdditionalInfo))
                {
                    if (WasCanceled)
                    {
                        // A canceled run never reports Success, even if every line processed
                        // before the cancel succeeded.
                        Success = false; 
                    }
                    this.DialogResult = DialogResult.OK;
                    return;
                }
                this.butOK.Enabled = true;
                this.butCancel.Enabled = false;
                // Reruns are allowed only now that the worker is done, and only if rows are
                // already selected.
                this.btChange.Enabled = this.listView1.SelectedItems.Count > 0;
            }
        }

        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundGlobalChangeResult bgcResult = new BackgroundGlobalChangeResult();
            // The result object is attached before any work starts, so RunWorkerCompleted can read
            // bError whenever the run was not cancelled.
            e.Result = bgcResult;

            // The worker thread takes on the UI's culture, so text built for this run is formatted
            // the same way as on the main window.
            if (this.CultureInfo != null)
            {
                //
                // throw the culture from the main window
                //
                Application.CurrentCulture = this.CultureInfo;
                Thread.CurrentThread.CurrentCulture = this.CultureInfo;
            }

            bool allHasError = false;

            try
            {
                // The loop does not break on cancel; each remaining index only sets e.Cancel and
                // clears Success, so no further lines are changed. Because
                // ApplyGlobalChangeSeriesToLIM is evaluated before the &&, every line is still
                // processed after an earlier failure.
                for (int i = 0; i < this.ChangeOptions.LineItemMastersToChange.Length; i++)
                {
                    if (this.backgroundWorker1.CancellationPending)
                    {
                        e.Cancel = true;
                        Success = false;
                    }
                    else
                    {
                        // Success is true only while every line so far returned true, so a
                        // single failed line leaves it false for the rest of the run.
                        // Cancellation or a thread abort also sets it to false.
                        Success = this.ApplyGlobalChangeSeriesToLIM(i, this.ChangeOptions.NewSeries, this.ChangeOptions.NewWindowSetID, ref allHasError, e, this.DoUpdateLinesLogic) && (i == 0 || Success);
                    }
                }
            }
            catch (ThreadAbortException)
            {
                this.Success = false;
                // Don't do anything because AbortCurrentThread has been requested.
                // the cancel will take care of everything
            }
            // True if any line reported an error through the ref flag, whether from an exception
            // or from the output helper.
            bgcResult.bError = allHasError;
        }

        /// <summary>
        /// Behind the scenes, these are actually LineItemMasterCollections because it
        /// is not guaranteed that the lim ids will be unique if there are delete line descendents.
        /// That means if there is a y6 (sname) and zz_cableid (name) with descendents in the quote,
        /// the lim id's will be the same. This is also true for if descendents are open or closed.
        /// When they are closed, the line item IDs will be the same.
        /// </summary>
        private class LineItemMasterToChange
        {
            /// <summary>
            /// Captures the ID of the collection's lim at construction; CurrentLineItemMasterID can
            /// be set separately from the collection afterwards.
            /// </summary>
            public LineItemMasterToChange(LineItemMasterCollection LineItemMasterCollection)
            {
                this.LineItemMasterCollection = LineItemMasterCollection;
                this.CurrentLineItemMasterID = LineItemMasterCollection.lim.LineItemMasterID;
            }
            public LineItemMasterCollection LineItemMasterCollection { get; set; }
            public Guid CurrentLineItemMasterID { get; set; }
        }

        #endregion

        /// <summary>
        /// Lets the user close the form once the run has finished and it stayed open to show
        /// results.
        /// </summary>
        private void butOK_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Matches UpdateRowByDelegateOnly so the worker can pass it to Invoke. iType chooses the
        /// image: 0 gives image 0, 1 or 2 give image 2, and anything else gives image 1.
        /// </summary>
        private delegate void UpdateRowDelegate(int iRow, string sLineNumber, int iType, string ErrorMessage, string Status, string ToolTipText, string PKUpdateMessages);

        private void listView1_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // A row carries a Tag only when it has an error or PK update messages, so View Error
            // is enabled only for a single row with something to show.
            this.butViewError.Enabled = this.listView1.SelectedItems.Count == 1 &&
                                        this.listView1.SelectedItems[0].Tag != null;
            this.btChange.Enabled = BackgroundThreadFinished && 
                                    this.listView1.SelectedItems.Count > 0;

        }

        /// <summary>
        /// Shows only the error text and passes null for the PK update messages, unlike the
        /// double-click view.
        /// </summary>
        private void butViewError_Click(object sender, System.EventArgs e)
        {
            if (this.listView1.SelectedItems.Count == 1)
            {
                GlobalChangesTag glTag = (GlobalChangesTag)this.listView1.SelectedItems[0].Tag;
                if (glTag != null)
                {
                    ViewGlobalChangeMessages errorMessageForm = new ViewGlobalChangeMessages
                                                                    (null, null, glTag.ErrorMessage, "Global Change Series - Error Message", this.Icon);
                    errorMessageForm.ShowDialog(this);
                    errorMessageForm.Dispose();
                }
            }
        }

        private void listView1_DoubleClick(object sender, EventArgs e)
        {
            // Ignores double-clicks when several rows are selected.
            if (this.listView1.SelectedItems.Count == 1)
            {
                ListViewItem lvItem = this.listView1.SelectedItems[0];
                GlobalChangesTag glTag = (GlobalChangesTag)lvItem.Tag;
                if (glTag != null)
                {
                    // Shows both the PK update messages and the error text stored in the row's
                    // tag.
                    ViewGlobalChangeMessages viewMsg = new ViewGlobalChangeMessages
                                                                    (null, glTag.PKUpdateMessages, glTag.ErrorMessage, "Global Change Series - Error Message", this.Icon);
                    viewMsg.ShowDialog(this);
                    viewMsg.Dispose();
                }
                else
                {
                    // Rows without a tag fall back to the tooltip, which UpdateRowByDelegateOnly
                    // blanks when the additional-info setting is off, so nothing is shown in that
                    // case.
                    if (lvItem.ToolTipText != string.Empty)
                    {
                        MessageBox.Show(lvItem.ToolTipText, 
                                        PrefsGlobalChangesResources.Strings.GlobalChangeSeries, 
                                        System.Windows.Forms.MessageBoxButtons.OK, 
                                        System.Windows.Forms.MessageBoxIcon.Asterisk);
                    }
                }
            }
        }
        /// <summary>
        /// This gives the user the ability to change what series changes were applied
        /// to a specific line item master. 
        /// NOTE: if the line item already has the same component, it will
        /// not be updated. If there are a lot of descendants that get updated, the history table
        /// may not show these results. A line can be counted as several "updated" if a line
        /// has been rebuilt and has a bunch of components change for the same line.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btChange_Click(object sender, EventArgs e)
        {
            if (this.listView1.SelectedItems.Count > 0)
            {
                List<Guid> linesSelected = new List<Guid>();

                // Row indices map straight onto LineItemMastersToChange, because LoadListview adds
                // one row per ID in array order.
                foreach (int index in this.listView1.SelectedIndices)
                {
                    if (ChangeOptions.LineItemMastersToChange.Length >= index)
                    {
                        linesSelected.Add(ChangeOptions.LineItemMastersToChange[index]);
                    }
                }
                // Opens the series-change form limited to the selected lines; it returns null
                // unless the user confirmed it.
                GlobalSeriesChangeOptions gsco = this.CallGlobalChangesSeriesForm(linesSelected);
                if (gsco != null)
                {
                    foreach (Guid limID in gsco.LineItemMastersToChange)
                    {
                        // Runs on the UI thread, one line at a time. The Invoke calls inside
                        // ApplyGlobalChangeSeriesToLIM then execute synchronously, and the form is
                        // unresponsive until every chosen line is done.
                        this.RunUpdateSeriesChangeSingleLine(gsco.NewSeries, gsco.NewWindowSetID, limID);
                    }
                }
            }
        }

        /// <summary>
        /// Always runs on the UI thread, either through Invoke or from the cancel button.
        /// BeginUpdate/EndUpdate wrap the edits, and any exception, such as a row index out of
        /// range, is caught here so a status update cannot end the worker.
        /// </summary>
        private void UpdateRowByDelegateOnly(int irow, string sLineNumber, int itype, string ErrorMessage, string Status, string ToolTipText, string PKUpdateMessages)
        {
            this.listView1.BeginUpdate();

            try
            {           
                ListViewItem lvi;
                lvi = this.listView1.Items[irow];
                lvi.SubItems[0].Text = sLineNumber;

                //
                // set the image.
                // 
                if (ErrorMessage != null && !string.IsNullOrEmpty(ErrorMessage) ||
                    PKUpdateMessages != null && !string.IsNullOrEmpty(PKUpdateMessages))
                {
                    lvi.Tag = new GlobalChangesTag(null, PKUpdateMessages, ErrorMessage, Guid.Empty);
                }
                else
                {
                    lvi.Tag = null;
                }
                switch (itype)
                {
                    case 0:
                        lvi.ImageIndex = 0;
                        break;
                    case 1:
                        lvi.ImageIndex = 2;
                        break;
                    case 2:
                        lvi.ImageIndex = 2;
                        break;
                    default:
                        lvi.ImageIndex = 1;
                        break;
                }

                // Records the row so a later cancel message is written where the worker currently
                // is.
                iCurrentRow = irow;

                //
                // move the status information.
                //
                if (Status != null && Status != String.Empty)
                {
                    // Rows made by LoadListview have only the label sub-item, so the first status
                    // update adds the status column.
                    if (lvi.SubItems.Count == 1)
                        lvi.SubItems.Add(Status);
                    else
                        lvi.SubItems[1].Text = Status;
                }
                // With the additional-info setting on, an empty ToolTipText keeps the previous
                // tooltip; with it off, the tooltip is always cleared.
                if (AppObject.AppConfig.GlobalSeriesChangeShowAdditionalInfo)
                {
                    if (ToolTipText != null && ToolTipText.Length > 0)
                        lvi.ToolTipText = ToolTipText;
                }
                else
                    lvi.ToolTipText = "";
            }
            catch
            {
            }
            finally
            {
                this.listView1.EndUpdate();
            }
        }

        /// <summary>
        /// Builds one row per ID in LineItemMastersToChange order, so row index equals array index.
        /// Each row starts with image 0 and only its label.
        /// </summary>
        private void LoadListview()
        {
            this.listView1.BeginUpdate();

            this.listView1.Items.Clear();
            foreach (Guid lineID in this.ChangeOptions.LineItemMastersToChange)
            {
                clsLineItemMaster lim = this.Quote.LineItemMasters.GetLineItemMaster(lineID);
                string rowLabel = GlobalChangesHelper.GetLineDescriptionForSeriesChange(lim); 
                ListViewItem lvitem = new ListViewItem(new string[] { rowLabel },
                                                        -1, SystemColors.WindowText,
                                                        SystemColors.Window, new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))));
                lvitem.ImageIndex = 0;
                this.listView1.Items.Add(lvitem);
            }
            this.listView1.EndUpdate();
        }

        /// <summary>
        /// Carries the error flag from DoWork to RunWorkerCompleted through e.Result.
        /// </summary>
        private class BackgroundGlobalChangeResult
        {
            public bool bError;
        }

        /// <summary>
        /// Apply the global change series to the passed in indexed line.
        /// This method also updates the status screen.
        /// </summary>
        /// <param name="rowIndex"></param>
        /// <param name="change"></param>
        private bool ApplyGlobalChangeSeriesToLIM(int rowIndex, string change, int specificWSID, ref bool errorOccurred, DoWorkEventArgs e, bool DoUpdateLinesLogic)
        {
            // Stays false when the programming point vetoes the line or no change is requested,
            // yet the line still goes through the output helper and row update below.
            bool returnVal = false;
            UpdateRowDelegate updRowDel;
            updRowDel = new UpdateRowDelegate(this.UpdateRowByDelegateOnly);

            Guid guidLimID = this.ChangeOptions.LineItemMastersToChange[rowIndex];
            clsLineItemMaster lim = this.Quote.LineItemMasters.GetLineItemMaster(guidLimID);

            string errorMessage = "";

            string rowLabel = GlobalChangesHelper.GetLineDescriptionForSeriesChange(lim); 
            bool hasError;
            int state;
            string Status;
            string lineDescription;
            string extraUserMessages;
            bool hasErrorForEntireLine = false;
            List<string> skippedMessages;
            string toolTipText;
            // First row update: the label plus an updating status, with no messages, so any tag
            // from a previous run is cleared.
            this.Invoke(updRowDel, new object[] { rowIndex, rowLabel, 0, null, PrefsGlobalChangesResources.Strings.UpdatingForGlobalChanges, rowLabel, null });

            string resultXml = string.Empty;
            string pkUpdateMessages = string.Empty;

            AfterGlobalSeriesChangesInfo info = new AfterGlobalSeriesChangesInfo(this.AppObject, this.Quote);
            info.AffectedLineItemMaster = lim;

            if (this.ProgrammingPoints.BeforeApplyGlobalChangeSeriesToLIM(info))
            {
                // Nothing is applied when the series is empty and specificWSID is -1.
                if (!string.IsNullOrEmpty(change) || specificWSID != -1)
                {
                    // We want them to be able to line level rules for pricing, but they should be able to 
                    // use clsLocking to determine if they don't want the improper pricing on a line that is locked

                    bool applyLineLevel = DoUpdateLinesLogic;
                    if (applyLineLevel)
                    {
                        string unusedVariable;
                        // Line-level logic runs only when no skip reason is returned; a locked
                        // line still gets the series change itself.
                        SkipUpdateLineReason reason = AProgrammingPoints.SkipUpdateLockedLine(lim, false, this.ProgrammingPoints, out unusedVariable);
                        applyLineLevel = reason == SkipUpdateLineReason.None;
                    }

                    // Call the applyGlobalChange series to the line.
                    try
                    {
                        // ClientLocal uses the CallConfigurator built in the constructor; any
                        // other context sends serialized parameters to the configurator registered
                        // for the line's brand.
                        if (this.GlobalChangesContext == GlobalChangesContext.ClientLocal)
                        {
                            returnVal = this.CallConfigurator.ApplyGlobalChangesSeries(ref lim, change, this.ConfiguratorStruct.GlobalChangesSeries, 
                                                                ref errorMessage, this.KeepCustomDealerPricing, this.KeepCustomCustomerPricing, 
                                                                out resultXml, this.AppObject.AppConfig.SeriesChangeUsePreferences, specificWSID, applyLineLevel, 
                                                                out pkUpdateMessages, this.AppObject.AppConfig.GlobalSeriesChangeShowAdditionalInfo);
                        }
                        else
                        {
                            GlobalChangesSeriesParameters gcsp = new GlobalChangesSeriesParameters(lim, change, this.ConfiguratorStruct.GlobalChangesSeries,
                                specificWSID, applyLineLevel, this.AppObject.AppConfig.GlobalSeriesChangeShowAdditionalInfo);
                            // The parameters travel as XML through the ref argument, and
                            // LoadSerialization reads back the error text, result XML and PK
                            // messages that the configurator filled in.
                            string xml = gcsp.GetSerialization();
                            returnVal = this.ConfiguratorsByBrand[lim.BrandID].ApplyGlobalChangesSeries(ref xml);
                            gcsp.LoadSerialization(xml);
                            errorMessage = gcsp.ErrorMessage;
                            resultXml = gcsp.ResultXml;
                            pkUpdateMessages = gcsp.PKUpdateMessages;
                            if (returnVal)
                            {
                                // The returned line replaces lim only on success, so the helpers
                                // below see the updated line.
                                lim = gcsp.LIM; 
                            }

                        }

                        hasErrorForEntireLine = false;
                    }
                    catch (Exception ex)
                    {
                        returnVal = false;
                        // The stack trace is kept in the message, so the row's tag and tooltip
                        // show where the failure happened.
                        errorMessage = ex.Message + Environment.NewLine + ex.StackTrace;
                        errorOccurred = true;
                        hasErrorForEntireLine = true;
                    }

                    // PK messages that ConfiguratorUtilities.HasMessage finds empty are cleared,
                    // so they do not give the row a tag.
                    if (!string.IsNullOrEmpty(pkUpdateMessages) &&
                        !ConfiguratorUtilities.HasMessage(pkUpdateMessages))
                    {
                        pkUpdateMessages = string.Empty;
                    }
                }
            }

            // The helper derives the row's state, status, description, extra messages and skipped
            // messages from the result, and may set errorOccurred. It gets the worker and e, and e
            // is null on single-line reruns.
            GlobalChangesHelper.DetermineSeriesChangeToSpecificLineOutput(resultXml, AppObject, rowLabel, errorMessage, returnVal, lim, this.ProgrammingPoints, pkUpdateMessages, ref errorOccurred, out hasError, out state, out Status, out lineDescription, out extraUserMessages, out skippedMessages, backgroundWorker1, e);
            toolTipText = lineDescription;
            string toolTipTextWithErrorAndSkipped = toolTipText;
            if (hasErrorForEntireLine)
            {
                toolTipTextWithErrorAndSkipped += System.Environment.NewLine + System.Environment.NewLine + errorMessage;
            }
            else if (!string.IsNullOrWhiteSpace(errorMessage))
            {
                toolTipTextWithErrorAndSkipped += Environment.NewLine + "\tError: " + errorMessage;
            }
            if (!string.IsNullOrWhiteSpace(extraUserMessages))
            {
                toolTipTextWithErrorAndSkipped += Environment.NewLine + extraUserMessages;
            }
            if (skippedMessages?.Count > 0)
            {
                // Each skipped message goes on its own tab-indented line after the error and extra
                // messages.
                foreach (string msg in skippedMessages)
                {
                    toolTipTextWithErrorAndSkipped += Environment.NewLine + "\t" + msg;
                }
            }

            // Final row update with the computed image state, status, tooltip and messages.
            this.Invoke(updRowDel, new object[] { rowIndex, lineDescription, state, errorMessage, Status, toolTipTextWithErrorAndSkipped, pkUpdateMessages });

            // Always runs, even for vetoed or failed lines, and receives hasError, returnVal and
            // AffectedLineItemMasters.
            GlobalChangesHelper.AfterApplySeriesChangeToSpecificLine(this.Quote, lim, hasError, this.AppObject, returnVal, this.ProgrammingPoints, this.AffectedLineItemMasters);
            return returnVal;
        }

        /// <summary>
        /// This method calls the global change series form directly with a specific line.
        /// </summary>
        /// <param name="linesToShow"></param>
        /// <returns></returns>
        private GlobalSeriesChangeOptions CallGlobalChangesSeriesForm(List<Guid> linesToShow)
        {
            GlobalSeriesChangeOptions gsChangeOptions = null;
            using (GlobalChangesSeries gcsForm = new GlobalChangesSeries(this.Quote, true, this.AppObject, this.ConfiguratorStruct, this.GlobalChangesContext, linesToShow, this.ConfiguratorsByBrand, this.ProgrammingPoints))
            {
                if (gcsForm.ShowDialog() == DialogResult.OK)
                {
                    gsChangeOptions = gcsForm.GetChosenOptions();
                }
            }
            return gsChangeOptions;
        }

        /// <summary>
        /// This method gets run when the user clicks the change
        /// button. It then find the index in the status grid and
        /// applies the selected parameters to that spot in the
        /// grid.
        /// </summary>
        /// <param name="changes"></param>
        /// <param name="specificWSID"></param>
        /// <param name="lineID"></param>
        private bool RunUpdateSeriesChangeSingleLine(string changes, int specificWSID, Guid lineID)
        {
            bool errorOccurred = false;
            int rowIndex = -1;
            //
            // limits where the line number hasn't already been done in the series all line changes
            //
            rowIndex = Array.IndexOf<Guid>(this.ChangeOptions.LineItemMastersToChange, lineID);
            if (rowIndex < 0)
            {
                return false;
            }

            // Line-level logic is off for lines already in AffectedLineItemMasters. So a line
            // changed by the first pass gets only the series change on a rerun, while a line not
            // yet affected can still get line-level logic if DoUpdateLinesLogic is set.
            return this.ApplyGlobalChangeSeriesToLIM(rowIndex, changes, specificWSID, ref errorOccurred, null, this.DoUpdateLinesLogic && !this.AffectedLineItemMasters.Contains(lineID));
        }
    }
}
