/*
 * Hosts the drawing offset group editor. On load it fills the listing control's option lists and
 * group rows from the database, and on first show it can convert legacy drawing offsets into
 * groups. Saving or removing a group through the listing writes to the database at once and sets a
 * flag; when that flag is set, closing offers to rebuild the legacy offsets. Long jobs (writing
 * legacy offsets, and generating groups from them for preview) run on worker threads. Their
 * progress goes through UpdateStatus, and their UI work is sent back to the UI thread with Invoke.
 * Closing is refused while either worker thread is alive.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using PKScriptGenerator = WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRia;
using CoreSettings = WeltaRiaEditor.TemplatesLogicCore.CoreSettings;


namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingOffsetsForm : Form
    {
        /// <summary>
        /// Worker that writes groups out as legacy offsets. FormClosing checks it, and CloseForm
        /// clears it.
        /// </summary>
        private Thread oSaveDrawingOffsetsThread;
        /// <summary>
        /// Worker that builds groups from legacy offsets for preview. FormClosing checks it so the
        /// form cannot close mid-run.
        /// </summary>
        private Thread oReloadFromLegacyOffsetsThread;

        /// <summary>
        /// Set after any group save or removal, or after the first-show conversion. When set,
        /// FormClosing offers the legacy offset import. SaveDrawingOffsets clears it.
        /// </summary>
        private bool bRecommendOffsetImport = false;

        public DrawingOffsetsForm()
        {
            InitializeComponent();
        }

        protected bool RecommendOffsetImport
        {
            get { return bRecommendOffsetImport; }
            set
            {
                if (bRecommendOffsetImport != value)
                {
                    bRecommendOffsetImport = value;
                }
            }
        }

        /// <summary>
        /// Runs only on the UI thread (from Load, Shown and the listing's reload event). It binds a
        /// fresh empty list first and then adds each database group to that bound list, so the
        /// control sees every row as it arrives.
        /// </summary>
        private void ReloadDrawingOffsetGroupListing()
        {
            ctlDrawingOffsetGroupListing.DataContext = new BindingList<DrawingOffsetGroup>();

            foreach (DrawingOffsetGroup Group in DrawingOffsetGroup.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString))
            {
                ctlDrawingOffsetGroupListing.DataContext.Add(Group);
            }
        }

        /// <summary>
        /// Progress callback handed to CoreRoutines. It keeps the panel's current visibility and
        /// uses block style, passing the callback's range and position straight through. It may be
        /// called from a worker thread, and UpdateStatus handles the marshalling.
        /// </summary>
        private void GenerateOffsetsStatusUpdated(string Message, int MinValue, int MaxValue, int CurrentValue)
        {
            this.UpdateStatus(pnlStatus.Visible, Message, MinValue, MaxValue, CurrentValue, ProgressBarStyle.Blocks);
        }

        private delegate void UpdateStatusDelegate(bool Visible, string Message, int MinValue, int MaxValue, int CurrentValue, ProgressBarStyle CurrentStyle);

        private void UpdateStatus(bool Visible, String Message, int MinValue, int MaxValue, int CurrentValue, ProgressBarStyle CurrentStyle)
        {
            // The three controls share one handle tree, but checking each one means that any of
            // them needing a marshal sends the whole update through pnlStatus.
            if (pnlStatus.InvokeRequired
                || lblStatusMessage.InvokeRequired
                || pbStatus.InvokeRequired)
            {
                UpdateStatusDelegate oDelegate
                    = new UpdateStatusDelegate(UpdateStatus);

                // Invoke is synchronous, so the calling worker waits until the UI thread has
                // applied the update before it continues.
                pnlStatus.Invoke(oDelegate
                    , Visible
                    , Message, MinValue, MaxValue, CurrentValue
                    , CurrentStyle);
            }
            else
            {
                pnlStatus.Visible = Visible;

                lblStatusMessage.Text = Message;

                // The range is set before Value, because ProgressBar throws if Value falls outside
                // Minimum..Maximum. For example, the reset call (0, 0, 0) gives an empty bar.
                pbStatus.Minimum = MinValue;
                pbStatus.Maximum = MaxValue;
                pbStatus.Value = CurrentValue;

                pbStatus.Style = CurrentStyle;
            }
        }



        /// <summary>
        /// The delegate and method pairs below share one pattern: off the UI thread, each call
        /// re-enters itself through Invoke; on the UI thread, it does the work directly.
        /// </summary>
        private delegate void SetDrawingOffsetGroupListingDataContextDelegate(BindingList<DrawingOffsetGroup> SourceList);

        private void SetDrawingOffsetGroupListingDataContext(BindingList<DrawingOffsetGroup> SourceList)
        {
            if (ctlDrawingOffsetGroupListing.InvokeRequired)
            {
                SetDrawingOffsetGroupListingDataContextDelegate oDelegate
                    = new SetDrawingOffsetGroupListingDataContextDelegate(SetDrawingOffsetGroupListingDataContext);

                ctlDrawingOffsetGroupListing.Invoke(oDelegate, SourceList);
            }
            else
            {
                ctlDrawingOffsetGroupListing.DataContext = SourceList;
            }
        }


        private delegate void ShowGroupsPreviewFormDelegate(BindingList<DrawingOffsetGroup> SourceList);


        /// <summary>
        /// Called from the legacy reload worker. Because Invoke blocks, that worker waits here
        /// until the modal preview and any save have finished.
        /// </summary>
        private void ShowGroupsPreviewForm(BindingList<DrawingOffsetGroup> SourceList)
        {
            if (this.InvokeRequired)
            {
                ShowGroupsPreviewFormDelegate oDelegate
                    = new ShowGroupsPreviewFormDelegate(ShowGroupsPreviewForm);

                this.Invoke(oDelegate, SourceList);
            }
            else
            {
                GeneratedGroupsPreviewForm oForm = new GeneratedGroupsPreviewForm();

                oForm.OffsetGroups = SourceList;

                // The current groups are replaced only when the preview returns OK and the user
                // also confirms the override.
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    if (
                        MessageBox.Show("This will override the current drawing offset groups in the system.  Are you sure you want to do this?", "Confirm Override"
                        , MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        // All existing group data is deleted before the previewed groups are saved
                        // one by one. A failure part way through therefore leaves only the groups
                        // saved so far.
                        CoreRoutines.DeleteAllDrawingOffsetGroupData();

                        foreach (DrawingOffsetGroup Group in SourceList)
                        {
                            Group.SaveToDatabase(
                                CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                        }
                    }
                }
            }
        }

        private delegate void SaveGeneratedDrawingOffsetGroupsDelegate(BindingList<DrawingOffsetGroup> SourceList);

        /// <summary>
        /// Saves each generated group without deleting or confirming anything first. The only
        /// caller, the first-show conversion, clears the group data beforehand.
        /// </summary>
        private void SaveGeneratedDrawingOffsetGroups(BindingList<DrawingOffsetGroup> SourceList)
        {
            if (this.InvokeRequired)
            {
                SaveGeneratedDrawingOffsetGroupsDelegate oDelegate
                    = new SaveGeneratedDrawingOffsetGroupsDelegate(SaveGeneratedDrawingOffsetGroups);

                this.Invoke(oDelegate, SourceList);
            }
            else
            {
                foreach (DrawingOffsetGroup Group in SourceList)
                {
                    Group.SaveToDatabase(
                        CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                }
            }
        }

        private delegate void SetRecommendOffsetImportDelegate(bool RecommendValue);

        private void SetRecommendOffsetImport(bool RecommendValue)
        {
            if (this.InvokeRequired)
            {
                SetRecommendOffsetImportDelegate oDelegate
                    = new SetRecommendOffsetImportDelegate(SetRecommendOffsetImport);

                this.Invoke(oDelegate, RecommendValue);
            }
            else
            {
                this.RecommendOffsetImport = RecommendValue;
            }
        }

        private delegate void CloseFormDelegate();

        /// <summary>
        /// Runs the close on the UI thread once the save worker finishes.
        /// </summary>
        private void CloseForm()
        {
            if (this.InvokeRequired)
            {
                CloseFormDelegate oDelegate
                    = new CloseFormDelegate(CloseForm);

                this.Invoke(oDelegate);
            }
            else
            {
                // The close is started from inside the save worker while that thread is still
                // alive. Clearing the field first stops FormClosing from cancelling this close as
                // a busy worker.
                oSaveDrawingOffsetsThread = null;
                this.Close();
            }
        }

        /// <summary>
        /// Thread entry for ParameterizedThreadStart, so its argument arrives as an object and must
        /// be a boxed bool. The button passes false to keep the form open; FormClosing passes true
        /// so the form closes afterwards.
        /// </summary>
        private void SaveDrawingOffsets(object CloseFormWhenFinished)
        {
            UpdateStatus(true, "", 0, 0, 0, ProgressBarStyle.Blocks);

            CoreRoutines.SaveDrawingOffsetGroupsToDrawingOffsets(GenerateOffsetsStatusUpdated);

            // Holds the last progress message on screen for one second before the panel is hidden.
            System.Threading.Thread.Sleep(1000);

            UpdateStatus(false, "", 0, 0, 0, ProgressBarStyle.Blocks);

            // Clearing the flag before CloseForm means the resulting FormClosing does not prompt
            // for the import a second time.
            SetRecommendOffsetImport(false);

            if ((bool)CloseFormWhenFinished)
            {
                CloseForm();
            }
        }

        /// <summary>
        /// Thread entry for the preview path. It collects every generated group, shows a marquee
        /// while the modal preview is open, then hides the panel once ShowGroupsPreviewForm
        /// returns.
        /// </summary>
        private void ReloadDrawingOffsetGroupListingFromLegacyOffsets()
        {
            UpdateStatus(true, "", 0, 0, 0, ProgressBarStyle.Blocks);

            BindingList<DrawingOffsetGroup> oList
                = new BindingList<DrawingOffsetGroup>();

            foreach (DrawingOffsetGroup Group in
                CoreRoutines.GenerateDrawingOffsetGroupsFromLegacyDrawingOffsets(GenerateOffsetsStatusUpdated))
            {
                oList.Add(Group);
            }

            UpdateStatus(true, "Previewing Drawing Groups...", 0, 0, 0, ProgressBarStyle.Marquee);

            ShowGroupsPreviewForm(oList);

            UpdateStatus(false, "", 0, 0, 0, ProgressBarStyle.Blocks);
        }

        /// <summary>
        /// Called on the UI thread from Shown, so the status updates and the save run directly
        /// instead of through Invoke. The form stays busy until all groups are saved.
        /// </summary>
        private void GenerateDrawingOffsetGroupsFromLegacyOffsets()
        {
            UpdateStatus(true, "", 0, 0, 0, ProgressBarStyle.Blocks);

            BindingList<DrawingOffsetGroup> oList
                = new BindingList<DrawingOffsetGroup>();

            foreach (DrawingOffsetGroup Group in
                CoreRoutines.GenerateDrawingOffsetGroupsFromLegacyDrawingOffsets(GenerateOffsetsStatusUpdated))
            {
                oList.Add(Group);
            }

            SaveGeneratedDrawingOffsetGroups(oList);

            UpdateStatus(false, "", 0, 0, 0, ProgressBarStyle.Blocks);
        }

        /// <summary>
        /// Each option list starts with a catch-all entry with value 0 and then takes the values
        /// from CoreRoutines. The listing rows are loaded last, after every option list is in
        /// place. The wait cursor is restored at the end.
        /// </summary>
        private void DrawingOffsetsForm_Load(object sender, EventArgs e)
        {
            Cursor oOldCursor = this.Cursor;
            this.Cursor = Cursors.WaitCursor;

            // The generate buttons panel appears only when the system settings enable internal
            // options.
            pnlInternalGenerateOptions.Visible = CoreSettings.CurrentSystemSettings.ShowInternalOptions;

            ctlDrawingOffsetGroupListing.AvailableSeries.Add(new KeyValuePair<string, int>("-Any-", 0));
            foreach (KeyValuePair<string, int> oPair in CoreRoutines.GetSeries(false))
            {
                ctlDrawingOffsetGroupListing.AvailableSeries.Add(oPair);
            }

            ctlDrawingOffsetGroupListing.AvailableProductTypes.Add(new KeyValuePair<string, ProductTypes>("-Any", (ProductTypes)0));
            foreach (KeyValuePair<String, ProductTypes> oPair in CoreRoutines.GetProductTypes(false))
            {
                ctlDrawingOffsetGroupListing.AvailableProductTypes.Add(oPair);
            }

            ctlDrawingOffsetGroupListing.AvailableShapes.Add(new KeyValuePair<string, WindowTypes>("-Any-", (WindowTypes)0));
            foreach (KeyValuePair<String, WindowTypes> oPair in CoreRoutines.GetShapes(false))
            {
                ctlDrawingOffsetGroupListing.AvailableShapes.Add(oPair);
            }

            // The base product type list takes the same CoreRoutines.GetProductTypes source as the
            // product type list above.
            ctlDrawingOffsetGroupListing.AvailableBaseProductTypes.Add(new KeyValuePair<string, ProductTypes>("-Any", (ProductTypes)0));
            foreach (KeyValuePair<String, ProductTypes> oPair in CoreRoutines.GetProductTypes(false))
            {
                ctlDrawingOffsetGroupListing.AvailableBaseProductTypes.Add(oPair);
            }

            ctlDrawingOffsetGroupListing.AvailableProductConfigurations.Add(new KeyValuePair<string, ProductConfigurations>("Standard", (ProductConfigurations)0));
            foreach (KeyValuePair<String, ProductConfigurations> oPair in CoreRoutines.GetProductConfigurations(false))
            {
                ctlDrawingOffsetGroupListing.AvailableProductConfigurations.Add(oPair);
            }

            foreach (DrawingOffsetGroupType DGT in DrawingOffsetGroupType.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString))
            {
                ctlDrawingOffsetGroupListing.AvailableDrawingOffsetGroupTypes.Add(DGT);
            }

            ReloadDrawingOffsetGroupListing();

            this.Cursor = oOldCursor;
        }

        private void ctlDrawingOffsetGroupListing_SaveGroupRequested(object sender, EventArgs e)
        {
            // Writes the listing's current group at once; there is no separate form-level save.
            ctlDrawingOffsetGroupListing.CurrentOffsetGroup.SaveToDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);

            RecommendOffsetImport = true;
        }

        private void ctlDrawingOffsetGroupListing_RemoveGroupRequested(object sender, EventArgs e)
        {
            // The group name is built into the prompt, and the group is removed only after the
            // user answers Yes.
            if (MessageBox.Show("Are you sure you want to remove the offset group \"" + ctlDrawingOffsetGroupListing.CurrentOffsetGroup.Name + "\"?", "Confirm Remove", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
            {
                ctlDrawingOffsetGroupListing.CurrentOffsetGroup.RemoveFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);

                RecommendOffsetImport = true;
            }
        }

        private void ctlDrawingOffsetGroupListing_ListReloadRequested(object sender, EventArgs e)
        {
            this.ReloadDrawingOffsetGroupListing();
        }

        private void btnGenerateOffsets_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("This will replace the current offsets in the system with those in the above listing.  Are you sure you want to do this?", "Confirm Override"
                , MessageBoxButtons.YesNo
                , MessageBoxIcon.Question) == DialogResult.Yes)
            {
                // Runs the save off the UI thread, starting it with false so the form stays open
                // when it finishes.
                oSaveDrawingOffsetsThread = new Thread(new ParameterizedThreadStart(SaveDrawingOffsets));
                oSaveDrawingOffsetsThread.Start(false);
            }
        }

        private void btnGenerateOffsetGroups_Click(object sender, EventArgs e)
        {
            bool bSave = true;

            // The settings flag is set by the first-show conversion. Once it is set, regenerating
            // needs an extra confirmation, and any answer other than Yes cancels.
            if (CoreSettings.CurrentSystemSettings.CurrentTemplateSettings.LegacyDrawingOffsetsImported)
            {
                if (
                    MessageBox.Show("The drawing offset groups have already been imported from the legacy offsets.  Generating them again is not recommended.  Do you want to continue?", "Confirm Prompt",
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question) != DialogResult.Yes)
                {
                    bSave = false;
                }
            }

            if (bSave)
            {
                // Uses the parameterless ThreadStart overload. The preview and override happen
                // later inside ShowGroupsPreviewForm.
                oReloadFromLegacyOffsetsThread = new Thread(ReloadDrawingOffsetGroupListingFromLegacyOffsets);
                oReloadFromLegacyOffsetsThread.Start();
            }
        }

        private void DrawingOffsetsForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing is cancelled outright, with no message, while either worker is still
            // running.
            if ((oSaveDrawingOffsetsThread != null && oSaveDrawingOffsetsThread.IsAlive)
                || (oReloadFromLegacyOffsetsThread != null && oReloadFromLegacyOffsetsThread.IsAlive))
            {
                e.Cancel = true;
                return;
            }
            // Validation runs first so that a pending edit in the listing can be saved and set
            // RecommendOffsetImport before the flag is checked.
            this.ctlDrawingOffsetGroupListing.Validate();

            this.ctlDrawingOffsetGroupListing.RunCurrentOffsetGroupChangedValidation();

            if (RecommendOffsetImport)
            {
                if (
                    MessageBox.Show("Any changes to the drawing offsets requires an import to the legacy drawing offsets table in order for the Configurator to recognise them.  Would you like to do this now?", "Offset Import Prompt"
                        , MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    // This close is cancelled and replaced by a save worker started with true.
                    // That worker clears the flag and calls CloseForm, which closes the form again
                    // without this prompt.
                    e.Cancel = true;

                    oSaveDrawingOffsetsThread = new Thread(new ParameterizedThreadStart(SaveDrawingOffsets));
                    oSaveDrawingOffsetsThread.Start(true);
                }
            }

        }

        private void DrawingOffsetsForm_Shown(object sender, EventArgs e)
        {
            // Conversion is offered only when legacy offsets exist and the settings say they have
            // not been imported yet. Declining the offer closes the form.
            int iTotalDrawingOffsetCount = CoreRoutines.GetLegacyDrawingOffsetCount();
           
            if(iTotalDrawingOffsetCount > 0 &&
                !CoreSettings.CurrentSystemSettings.CurrentTemplateSettings.LegacyDrawingOffsetsImported)
            {
                if(
                    MessageBox.Show("Since this appears to be the first time you have used the new drawing templates would you like to convert your existing drawing offsets to the new template format?  This is required if you wish to use the new drawing template", "Convert Prompt"
                    ,MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    // Counts only the legacy offsets that can be converted. If every offset is
                    // convertible, both counts match and no data-loss warning is shown; if 10
                    // exist and only 8 can be converted, the user is warned first.
                    int iConvertableOffsetCount = CoreRoutines.GetConvertableLegacyDrawingOffsetCount();


                    if(iConvertableOffsetCount > 0)
                    {
                        bool bGo = true;

                        // Check for loss of data
                        if(iTotalDrawingOffsetCount != iConvertableOffsetCount)
                        {
                            if(
                                MessageBox.Show("There are one or more drawing offsets that cannot be converted due to there being no Group ID available for these offsets.  Continuing with the conversion may result in a loss of data.  Are you sure you want to continue?"
                                ,"Data Fideltiy Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) != DialogResult.Yes)
                            {
                                bGo = false;
                            }
                        }

                        if(bGo)
                        {
                            // Existing group data is cleared before the generated groups are
                            // saved. Then the imported flag is set, the listing is reloaded, and
                            // the legacy import is recommended for when the form closes.
                            CoreRoutines.DeleteAllDrawingOffsetGroupData();

                            GenerateDrawingOffsetGroupsFromLegacyOffsets();

                            CoreSettings.CurrentSystemSettings.CurrentTemplateSettings.LegacyDrawingOffsetsImported = true;
                            ReloadDrawingOffsetGroupListing();
                            RecommendOffsetImport = true;
                        }
                        else
                        {
                            // Declining the data-loss warning closes the form without converting
                            // anything.
                            this.Close();
                        }
                    }
                    else
                    {
                        MessageBox.Show("It appears that none of the existing drawing offsets can be converted to the new drawing template.  This is usually because a final import from the drawing spreadsheet template was not done.\r\n\r\nPlease update the \"PK Automation Code.xls\" file to the latest available version and re-import the drawing offsets from the spreadsheet.  Once that is done try this conversion again."
                            , "Conversion Error", MessageBoxButtons.OK, MessageBoxIcon.Error);

                        // When no offset can be converted, the error message is shown and the form
                        // closes, because there is nothing to convert.
                        this.Close();
                    }
                }
                else
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// The same button is also the form's CancelButton, so Escape triggers the same close path
        /// and FormClosing checks.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
