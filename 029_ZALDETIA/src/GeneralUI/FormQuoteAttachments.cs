/*
 * Shows a quotation's attachments in a dialog and lets the user add, edit, delete and open them,
 * all against a cloned working list that reaches the quotation only when OK is pressed after a
 * change. The constructor builds the source entries: an All entry, a quote-level entry, and one
 * entry per line item. It then sorts each attachment into the quote-level or a line bucket and
 * records that choice in a mapping dictionary. The source combo box picks which entry's
 * attachments LoadQuoteAttachmentInfo lists. Add, edit and delete each update the working list,
 * the buckets and the mapping together, then refresh the combo box and reload the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Three structures describe the same attachments and must stay in step: m_oQuoteAttachments,
    /// each source entry's RelevantAttachments, and m_oAttachmentToSourceMapping. Every method that
    /// changes one of them changes the other two before the list is reloaded.
    /// </summary>
    public class FormQuoteAttachments : Form
    {
        #region X. Member Variables

        //Help Provider for Launching and pulling up local help topics.
        private HelpProvider hpHelpProvider;

        //As far as the GeneralUI project is concerned, V3-H is a separate help file, with separate topics.
        //This is a change from v3-G which was a single help file.
        //If in the future we merge our two help files into one, then HELP_FILE_NAME will get removed, and HELP_FILE_TOPIC will just become part of the HelpProvider.SetHelpKeyword method call.
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Quote_Attachments_Form.htm";

        /// <summary>
        /// Equals 5 × 1024 × 1024 bytes. AddAttachment accepts only files strictly smaller than
        /// this, so a file of exactly 5242880 bytes is rejected.
        /// </summary>
        internal const long FILE_SIZE_LIMIT = 5242880; // bytes
        /// <summary>
        /// The quotation passed in. It is left alone until btnOK_Click applies the working list to
        /// its QuoteAttachments.
        /// </summary>
        private clsQuotation m_oCQ;
        private QuoteAttachmentList m_oQuoteAttachments; // working copy of what ships back to m_oCQ
        /// <summary>
        /// Used only by ViewFile, to fetch attachment bytes that are not loaded yet.
        /// </summary>
        private IDataAccess.IDataAccess m_oIDA;
        /// <summary>
        /// When true, the Cancel panel is hidden and EnableToolbarButtons and the context-menu
        /// logic enable nothing but viewing.
        /// </summary>
        private bool m_bReadOnly;
        /// <summary>
        /// Set by a successful add, edit or delete. btnOK_Click applies changes only when it is
        /// true; otherwise it returns Cancel.
        /// </summary>
        private bool m_bDirty = false;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Stays false for the whole constructor. Setting cboSource.SelectedItem there fires
        /// SelectedIndexChanged, and this flag stops that handler from loading the list before the
        /// constructor's own LoadQuoteAttachmentInfo call.
        /// </summary>
        private bool m_bInitialized = false;
        /// <summary>
        /// Order is All, then quote level, then one entry per line in q.LineItemMasters order.
        /// RefreshDropdown rebuilds the combo box from this list, so the combo box always shows
        /// this order.
        /// </summary>
        private List<AttachmentSourceInfo> m_oAllSourceEntries;
        private AttachmentSourceInfo m_oQuoteLevelSource; // refers to the entry in m_oAllSourceEntries
        /// <summary>
        /// Maps each attachment to its quote-level or line bucket, never to the All entry. Edit and
        /// Delete look attachments up here by the object held in a list item's Tag, so a replaced
        /// attachment must be re-keyed.
        /// </summary>
        private Dictionary<QuoteAttachmentBase, AttachmentSourceInfo> m_oAttachmentToSourceMapping;
        private bool m_bProgrammaticallyUpdatingUI = false; // set to true whenever we make programmatic changes to the cboSource combo-box (in order to avoid infinite loops with the event handler)
        #endregion
        #region X. Web Form Designer generated code

        #region X. Constructor

        /// <summary>
        /// ContextLine chooses the initially selected source. When it is null or matches no line of
        /// the quote, the All entry is selected.
        /// </summary>
        public FormQuoteAttachments(
            Icon icon
            , clsQuotation q
            , IDataAccess.IDataAccess DataAccess
            , bool ReadOnly
            , clsApplicationObject AppObject
            , clsLineItemMaster ContextLine)
        {
            // Must run first, because every control used below, cboSource included, is created
            // there.
            InitializeComponent();

            //Help Provider Functionality
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;

            m_oCQ = q;
            m_oIDA = DataAccess;
            m_bReadOnly = ReadOnly;
            m_bDirty = false;
            m_oAttachmentToSourceMapping = new Dictionary<QuoteAttachmentBase, AttachmentSourceInfo>();

            m_oQuoteAttachments = new QuoteAttachmentList();
            // With no attachments on the quote, the empty list created above is kept, so the All
            // entry still has a list to show.
            if (q.QuoteAttachments != null && ((List<QuoteAttachmentBase>)q.QuoteAttachments).Count > 0)
                // Copy them by value rather than by reference
                // - this way if user makes changes then clicks Cancel, we lose the changes
                m_oQuoteAttachments = q.QuoteAttachments.Clone(!AppObject.User.Manufacturer);

            m_oAllSourceEntries = new List<AttachmentSourceInfo>();

            // Unlike the quote and line entries, the All entry is given the working list itself
            // rather than a fresh list. AddAttachment, EditAttachment and DeleteAttachment never
            // update an All bucket separately; they change only m_oQuoteAttachments for it.
            AttachmentSourceInfo oAllSourcesInfo = new AttachmentSourceInfo(AttachmentSourceType.All, null, m_oQuoteAttachments);
            AttachmentSourceInfo oInitialSource = oAllSourcesInfo;
            m_oQuoteLevelSource = new AttachmentSourceInfo(AttachmentSourceType.Quote, null, new QuoteAttachmentList());

            // Lets each attachment find its line entry by LineItemMasterID. The indexer assignment
            // below means that, if two lines shared an ID, the later entry would win.
            Dictionary<Guid, AttachmentSourceInfo> oLineSources = new Dictionary<Guid, AttachmentSourceInfo>();

            m_oAllSourceEntries.Add(oAllSourcesInfo);
            m_oAllSourceEntries.Add(m_oQuoteLevelSource);
            foreach (clsLineItemMaster oLineItemMaster in q.LineItemMasters)
            {
                AttachmentSourceInfo oLineSource = new AttachmentSourceInfo(AttachmentSourceType.Line, oLineItemMaster, new QuoteAttachmentList());
                m_oAllSourceEntries.Add(oLineSource);
                oLineSources[oLineItemMaster.LineItemMasterID] = oLineSource;

                if (ContextLine != null && oLineItemMaster.LineItemMasterID == ContextLine.LineItemMasterID)
                    oInitialSource = oLineSource;
            }

            foreach (AttachmentSourceInfo oSourceInfo in m_oAllSourceEntries)
            {
                cboSource.Items.Add(oSourceInfo);
            }

            // Puts each cloned attachment into exactly one bucket and records that bucket in the
            // mapping.
            foreach (QuoteAttachmentBase oQuoteAttachment in m_oQuoteAttachments)
            {
                AttachmentSourceInfo oAssociatedLineSource = null;
                // An empty LineItemMasterID marks a quote-level attachment, so no lookup is
                // attempted.
                if (oQuoteAttachment.LineItemMasterID != Guid.Empty)
                {
                    oLineSources.TryGetValue(oQuoteAttachment.LineItemMasterID, out oAssociatedLineSource); // TryGetValue method returns false and puts null in the out parameter if it can't find the specified key in the dictionary.
                }

                AttachmentSourceInfo oRelevantSource;

                // Falls back to quote level both for quote-level attachments and for attachments
                // whose line ID matches none of the quote's current line items.
                if (oAssociatedLineSource == null)
                    oRelevantSource = m_oQuoteLevelSource;        
                else
                    oRelevantSource = oAssociatedLineSource;

                oRelevantSource.RelevantAttachments.Add(oQuoteAttachment);
                m_oAttachmentToSourceMapping[oQuoteAttachment] = oRelevantSource;
            }

            // The SelectedIndexChanged this raises is ignored because m_bInitialized is still
            // false. The list is filled once, by the call further down.
            cboSource.SelectedItem = oInitialSource;

            // In read-only mode only OK stays visible, and with no changes made it returns Cancel.
            if (m_bReadOnly)
                this.pnlCancelButton.Visible = false;

            m_oAppObject = AppObject;

            // The designer caption is used as a format string, and its placeholder receives the
            // configured singular quote name.
            this.Text = string.Format(this.Text, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            // Users who are not manufacturers get no toolbar button, menu item or tip for
            // internal-only attachments.
            if (!m_oAppObject.User.Manufacturer)
            {
                this.mnuAddInternal.Visible = false;
                this.tsbAddInternal.Visible = false;
                this.pnlInternalOnlyTip.Visible = false;
            }

            LoadQuoteAttachmentInfo();

            m_bInitialized = true;
        }

        #endregion

        #region X. Event Handlers

        private void toolStripButtonAdd_Click(object sender, EventArgs e)
        {
            AddAttachment();
        }

        private void tsbAddInternal_Click(object sender, EventArgs e)
        {
            AddAttachment(true);
        }

        private void toolStripButtonEdit_Click(object sender, EventArgs e)
        {
            EditAttachment();
        }

        private void toolStripButtonDelete_Click(object sender, EventArgs e)
        {
            DeleteAttachment();
        }

        private void toolStripButtonView_Click(object sender, EventArgs e)
        {
            OpenAttachment();
        }

        /// <summary>
        /// With no changes, Cancel is returned even though OK was pressed, so the caller can tell
        /// that nothing was applied.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (m_bDirty)
            {
                // Copies the working list's state into the quotation's own list; the same
                // Manufacturer-derived flag given to Clone in the constructor is passed here.
                m_oCQ.QuoteAttachments.ApplyChanges(m_oQuoteAttachments, !m_oAppObject.User.Manufacturer);
                DialogResult = DialogResult.OK;
                return;
            }

            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// The working copy is simply dropped, so nothing done in the dialog reaches the quotation.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void mnuDetails_Click(object sender, EventArgs e)
        {
            listViewData.View = View.Details;
        }

        private void mnuIcons_Click(object sender, EventArgs e)
        {
            listViewData.View = View.LargeIcon;
        }

        private void mnuAdd_Click(object sender, EventArgs e)
        {
            AddAttachment();
        }

        private void mnuAddInternal_Click(object sender, EventArgs e)
        {
            AddAttachment(true);
        }

        private void mnuEdit_Click(object sender, EventArgs e)
        {
            EditAttachment();
        }

        private void mnuDelete_Click(object sender, EventArgs e)
        {
            DeleteAttachment();
        }

        private void mnuOpen_Click(object sender, EventArgs e)
        {
            OpenAttachment();
        }

        /// <summary>
        /// On a right click, the context menu is prepared for the current selection before it
        /// opens. For any button, the toolbar is then synced to whether something is selected.
        /// </summary>
        private void listViewData_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // Read-only mode allows only Open, and only when an item is selected. Add, Edit,
                // Delete and Add Internal stay disabled.
                if (m_bReadOnly)
                {
                    this.contextMenuStripViews.Items["mnuAddInternal"].Enabled = false;
                    if (listViewData.SelectedItems.Count > 0)
                    {
                        this.contextMenuStripViews.Items["mnuAdd"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuEdit"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuDelete"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuOpen"].Enabled = true;
                    }
                    else
                    {
                        this.contextMenuStripViews.Items["mnuAdd"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuEdit"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuDelete"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuOpen"].Enabled = false;
                    }
                }
                else  //Not ReadOnly
                {
                    // In editable mode, mnuAdd and mnuAddInternal are not touched here, so they
                    // keep their designer state, or stay hidden for non-manufacturers.
                    if (listViewData.SelectedItems.Count > 0)
                    {
                        this.contextMenuStripViews.Items["mnuEdit"].Enabled = true;
                        this.contextMenuStripViews.Items["mnuDelete"].Enabled = true;
                        this.contextMenuStripViews.Items["mnuOpen"].Enabled = true;
                    }
                    else
                    {
                        this.contextMenuStripViews.Items["mnuEdit"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuDelete"].Enabled = false;
                        this.contextMenuStripViews.Items["mnuOpen"].Enabled = false;
                    }
                }
            }

            if (listViewData.SelectedItems.Count > 0)
            {
                EnableToolbarButtons(true);
            }
            else
            {
                EnableToolbarButtons(false);
            }
        }

        /// <summary>
        /// Opens only the first selected item, through the same path as the View button.
        /// </summary>
        private void listViewData_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            OpenAttachment();
        }

        /// <summary>
        /// Skips loading during construction and while RefreshDropdown is rebuilding the items.
        /// Otherwise the handler could run with no selected item.
        /// </summary>
        private void cboSource_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.m_bInitialized && !this.m_bProgrammaticallyUpdatingUI)
                LoadQuoteAttachmentInfo();
        }

        #endregion

        #region X. Private Methods

        #region View

        /// <summary>
        /// Rebuilds the list view and its image list from the RelevantAttachments of the currently
        /// selected source entry. Callers must make sure cboSource has a selected item.
        /// </summary>
        private void LoadQuoteAttachmentInfo()
        {
            // Clear the contents
            listViewData.Items.Clear();

            // Image index 0 is always the generic paperwork icon, and thumbnails are appended
            // after it. For example, two attachments with thumbnails get indices 1 and 2, and one
            // without a thumbnail gets 0.
            imagesThumbnails.Images.Clear();
            imagesThumbnails.Images.Add(Properties.Resources.XPPaperwork);

            // List all of the attachments
            foreach (QuoteAttachmentBase oAttachment in ((AttachmentSourceInfo)cboSource.SelectedItem).RelevantAttachments)
            {
                int iImageIndex = -1;
                string sFileName = oAttachment.AttachmentFileName;
                if (oAttachment.Thumbnail != null)
                {
                    Image oTempImage = Image.FromStream(new MemoryStream(oAttachment.Thumbnail));
                    imagesThumbnails.Images.Add(oTempImage);
                    iImageIndex = imagesThumbnails.Images.Count - 1;
                }
                else
                    iImageIndex = 0;

                // Subitems follow the column order set in the designer: file name, description,
                // creation date, show-in-reports.
                ListViewItem oListItem = new ListViewItem(new string[] { sFileName, oAttachment.Description, oAttachment.AttachmentCreatedDate.ToShortDateString(), oAttachment.ShowInReports.ToString() }, iImageIndex);
                // The attachment object itself is kept in Tag. Edit, Delete and Open read it back
                // from there, and it is the key used in m_oAttachmentToSourceMapping.
                oListItem.Tag = oAttachment;

                // Red text marks internal-only attachments, matching the red tip label.
                if (oAttachment.AccessScope == QuoteAttachmentAccessScope.Internal)
                    oListItem.ForeColor = Color.Red;

                if (oAttachment.ShowInReports)
                    oListItem.BackColor = Color.LightGray;

                listViewData.Items.Add(oListItem);
            }

            // The rebuilt list has no selection, so the toolbar is reset to its no-selection
            // state.
            this.EnableToolbarButtons(false);
        }


        /// <summary>
        /// Enable means an item is selected. Read-only mode allows at most View and always disables
        /// Add Internal. Editable mode keeps Add on and ties Edit, Delete and View to the
        /// selection. tsbAddInternal is changed only in the read-only branch.
        /// </summary>
        private void EnableToolbarButtons(bool Enable)
        {
            if (m_bReadOnly)
            {
                tsbAddInternal.Enabled = false;
                if (Enable)
                {
                    toolStripButtonAdd.Enabled = false;
                    toolStripButtonEdit.Enabled = false;
                    toolStripButtonDelete.Enabled = false;
                    toolStripButtonView.Enabled = true;
                }
                else
                {
                    toolStripButtonAdd.Enabled = false;
                    toolStripButtonEdit.Enabled = false;
                    toolStripButtonDelete.Enabled = false;
                    toolStripButtonView.Enabled = false;
                }
            }
            else
            {
                if (Enable)
                {
                    toolStripButtonAdd.Enabled = true;
                    toolStripButtonEdit.Enabled = true;
                    toolStripButtonDelete.Enabled = true;
                    toolStripButtonView.Enabled = true;
                }
                else
                {
                    toolStripButtonAdd.Enabled = true;
                    toolStripButtonEdit.Enabled = false;
                    toolStripButtonDelete.Enabled = false;
                    toolStripButtonView.Enabled = false;
                }
            }

        }

        /// <summary>
        /// Fetches the attachment's bytes on demand when they are not loaded, unzips them, writes
        /// them to the TEMP folder, and starts that file as a process. Any failure to load, whether
        /// an exception or DataLoaded still false after the fetch, ends in the same message box.
        /// </summary>
        private void ViewFile(QuoteAttachmentBase oAttachment)
        {
            //some of the quote attachments being viewed appear to be virgin
            //with no attachmentdata so we need to make sure we get that before attempting
            //to unzip them, otherwise they will cause the ui to crash upon view
            bool bDataLoaded = true;
            if (!oAttachment.DataLoaded)
            {
                try
                {
                    oAttachment.AttachmentData = this.m_oIDA.FillQuoteAttachmentData(oAttachment.AttachmentID, oAttachment.QuoteID, oAttachment.AttachmentHashCode);
                    if (!oAttachment.DataLoaded)
                    {
                        bDataLoaded = false;
                    } 
                }
                catch
                {
                    bDataLoaded = false; 
                }
            }

            if (bDataLoaded)
            {
                // Path.GetFileName drops any directory part of the stored name, so the file always
                // lands directly in TEMP. A second attachment with the same name overwrites the
                // first.
                string sTempName = Environment.GetEnvironmentVariable("TEMP") + @"\" + Path.GetFileName(oAttachment.AttachmentFileName);
                if (oAttachment.AttachmentData != null)
                {
                    // The stored bytes are zipped, so they are unzipped before being written.
                    byte[] bytData = ZALDETIA.CommonLibrary.Zip.UnZipDataByte(oAttachment.AttachmentData);
                    try
                    {
                        // Only IOException is handled here, by showing its message and returning
                        // before anything is started.
                        File.WriteAllBytes(sTempName, bytData);
                    }
                    catch (IOException ex)
                    {
                        MessageBox.Show(ex.Message, Strings.OpenAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return;
                    }
                    System.Diagnostics.Process prcExecuteAttachment = new System.Diagnostics.Process();
                    prcExecuteAttachment.StartInfo.FileName = sTempName;
                    prcExecuteAttachment.EnableRaisingEvents = false;
                    prcExecuteAttachment.Start();
                }
                else
                {
                    MessageBox.Show(GeneralUIResources.Strings.UnableToLoadTheDataForThisAttachmentPleaseTryAgain, Strings.OpenAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
            else
            {
                MessageBox.Show(GeneralUIResources.Strings.UnableToLoadTheDataForThisAttachmentPleaseTryAgain, Strings.OpenAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            return;
        }

        #endregion

        #region Modify

        /// <summary>
        /// Handles every file chosen in the multi-select dialog on its own. A name over 100
        /// characters, a file over the size limit, or an exception while reading shows a message
        /// for that file, and the loop goes on to the next. Accepted files are added as quote-level
        /// or line attachments according to the selected source.
        /// </summary>
        private void AddAttachment(bool internalOnly = false) 
        {
            AttachmentSourceInfo oSelectedSourceInfo = (AttachmentSourceInfo)cboSource.SelectedItem;
            byte[] bytData = null;

            if (dlgOpenFile.ShowDialog(this) == DialogResult.OK)
            {
                Cursor.Current = Cursors.WaitCursor;
                foreach (string sFileName in dlgOpenFile.FileNames)
                {
                    FileInfo oFileInfo = new FileInfo(sFileName.Trim());
                    long bytFileSize = oFileInfo.Length;

                    if (oFileInfo.Name.Length > 100)
                    {
                        MessageBox.Show(string.Format(GeneralUIResources.Strings.TheFollowingFileNameExceedsCharacterLength,
                             100.ToString(), oFileInfo.Name.Trim()),
                            GeneralUIResources.Strings.FileAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    }
                    else
                    {
                        // A strict comparison: for example, 5242879 bytes passes and 5242880 bytes
                        // does not.
                        if (bytFileSize < FILE_SIZE_LIMIT)
                        {
                            try
                            {
                                // Stream the file into the database:
                                bytData = StreamFile(sFileName.Trim());

                                QuoteAttachmentBase oAttachment = new QuoteAttachmentBase();

                                // Stays null when the selected entry has no SourceLine, which is
                                // the case for the All and quote-level entries.
                                Guid? oLineItemMasterID = null;
                                if (oSelectedSourceInfo.SourceLine != null)
                                    oLineItemMasterID = oSelectedSourceInfo.SourceLine.LineItemMasterID;

                                string sShortFileName = sFileName.Trim();
                                // Keeps the text after the last backslash, so "C:\docs\plan.pdf"
                                // becomes "plan.pdf". With no backslash, LastIndexOf gives -1, the
                                // start index becomes 0, and the whole name is kept.
                                sShortFileName = sShortFileName.Substring(sShortFileName.LastIndexOf("\\") + 1);

                                string sDescription = "";
                                // The default description is the short file name cut to its first
                                // 50 characters.
                                if (sShortFileName.Length > 50)
                                    sDescription = sShortFileName.Substring(0, 50);
                                else
                                    sDescription = sShortFileName;

                                // The attachment built here replaces the empty one created above.
                                // internalOnly decides between Internal and General access scope.
                                oAttachment = QuoteAttachmentHelper.ConstructQuoteAttachment(m_oCQ.QuotationID, oLineItemMasterID, sShortFileName, sDescription, bytData, QuoteAttachmentSource.UI, QuoteAttachmentType.None, null, internalOnly ? QuoteAttachmentAccessScope.Internal : QuoteAttachmentAccessScope.General);

                                m_oQuoteAttachments.Add(oAttachment);

                                AttachmentSourceInfo oActualUnsavedSource;
                                // A file added while All is selected goes into the quote-level
                                // bucket. It still shows under All because it was just added to
                                // the working list.
                                if (oSelectedSourceInfo.SourceType == AttachmentSourceType.All)
                                    oActualUnsavedSource = m_oQuoteLevelSource;
                                else
                                    oActualUnsavedSource = oSelectedSourceInfo;

                                oActualUnsavedSource.RelevantAttachments.Add(oAttachment);
                                m_oAttachmentToSourceMapping[oAttachment] = oActualUnsavedSource;
                                m_bDirty = true; 
                            }
                            catch
                            {
                                MessageBox.Show(GeneralUIResources.Strings.ThereWasAnIssueAddingTheFollowingFilePleaseTryToAttachTheFileAgainN + sFileName, Strings.FileAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            }
                        }
                        else
                        {
                            MessageBox.Show(GeneralUIResources.Strings.TheFollowingFileExceedsThe5MBSizeLimit + sFileName.Trim(), GeneralUIResources.Strings.FileAttachmentError, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        }
                    }
                }
                Cursor.Current = Cursors.Default;
                // Runs once after the loop, even when every file was rejected. The items are
                // re-added so the combo box reflects the changed lists, and the current selection
                // is then reloaded.
                RefreshDropdown();
                LoadQuoteAttachmentInfo();
            }
        }

        /// <summary>
        /// Edits a clone of the first selected attachment in FormEditQuoteAttachment. Attachments
        /// from SharePoint are refused. Only on OK is the clone put in place of the original in the
        /// working list, the buckets and the mapping.
        /// </summary>
        private void EditAttachment()
        {
            QuoteAttachmentBase oAttachment = (QuoteAttachmentBase)listViewData.SelectedItems[0].Tag;
            QuoteAttachmentBase oWorkingAttachment = oAttachment.Clone();

            if (oAttachment.AttachmentSource == QuoteAttachmentSource.SharePoint)
            {
                ZALDETIABox.Show(GeneralUIResources.Strings.ViewAttachmentsCannotBeEdited,
                 GeneralUIResources.Strings.Warning, MessageBoxButtons.OK);
                return;
            }

            AttachmentSourceInfo oOriginalSource = m_oAttachmentToSourceMapping[oAttachment];
            List<AttachmentSourceInfo> oValidSourceChoices = new List<AttachmentSourceInfo>();

            foreach (AttachmentSourceInfo oSourceInfo in m_oAllSourceEntries)
            {
                // DisplayAttachmentCount is cleared on every entry while the edit dialog is open
                // and set back once it closes, whatever the dialog returns. All is left out of the
                // choices, so an attachment can move only to the quote level or to a line.
                oSourceInfo.DisplayAttachmentCount = false;

                if (oSourceInfo.SourceType != AttachmentSourceType.All)
                    oValidSourceChoices.Add(oSourceInfo);
            }

            FormEditQuoteAttachment oForm = new FormEditQuoteAttachment(Icon, oWorkingAttachment, m_oAppObject, oOriginalSource, oValidSourceChoices);
            DialogResult oResult = oForm.ShowDialog(this);

            foreach (AttachmentSourceInfo oSourceInfo in m_oAllSourceEntries)
            {
                oSourceInfo.DisplayAttachmentCount = true;
            }

            if (oResult == DialogResult.OK)
            {
                // Shift the changed attachment out of the master list, then shift it back to the same index, so that the ApplyChanges method will discard the old one and accept the new one
                QuoteAttachmentBase oFinalAttachment = oWorkingAttachment.Clone();
                // Keeps the attachment's index in the working list.
                m_oQuoteAttachments[m_oQuoteAttachments.IndexOf(oAttachment)] = oFinalAttachment;

                AttachmentSourceInfo oNewSource = oForm.SelectedSource;
                bool bAlreadyInCorrectSource = oOriginalSource == oNewSource;

                // If the source is unchanged, the attachment is replaced at the same index in its
                // bucket. If it moved, it takes the new line's ID, or Guid.Empty for quote level,
                // its LineID is cleared, and it is moved between buckets.
                if (oOriginalSource == oNewSource)
                    oOriginalSource.RelevantAttachments[oOriginalSource.RelevantAttachments.IndexOf(oAttachment)] = oFinalAttachment;
                else
                {
                    oFinalAttachment.LineItemMasterID = oNewSource.SourceLine == null ? Guid.Empty : oNewSource.SourceLine.LineItemMasterID;
                    oFinalAttachment.LineID = Guid.Empty;
                    oOriginalSource.RelevantAttachments.Remove(oAttachment);
                    oNewSource.RelevantAttachments.Add(oFinalAttachment);
                }

                // The old object is no longer in any list, so its key is dropped and the new
                // object is mapped in its place.
                m_oAttachmentToSourceMapping.Remove(oAttachment);
                m_oAttachmentToSourceMapping[oFinalAttachment] = oNewSource;

                m_bDirty = true;


                // When the source changed, the new source always differs from the current
                // selection, which was either All or the original source. Selecting it therefore
                // raises SelectedIndexChanged, and RefreshDropdown has already cleared the guard,
                // so that handler reloads the list.
                if (bAlreadyInCorrectSource)
                {
                    LoadQuoteAttachmentInfo();
                }
                else
                {
                    RefreshDropdown();
                    cboSource.SelectedItem = oNewSource;
                }
            }
        }

        /// <summary>
        /// Collects the selection into a separate list first, then removes each attachment from the
        /// working list, from its bucket found through the mapping, and from the mapping. Nothing
        /// changes if the user answers No.
        /// </summary>
        private void DeleteAttachment()
        {
            if (ZALDETIABox.Show(GeneralUIResources.Strings.AreYouSureYouWantToDeleteTheSelectedAttachmentS, Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                foreach (QuoteAttachmentBase oAttachment in GetSelectedItemsList())
                {
                    // Remove desired files from the local working copies of the list
                    m_oQuoteAttachments.Remove(oAttachment);
                    m_oAttachmentToSourceMapping[oAttachment].RelevantAttachments.Remove(oAttachment);
                    m_oAttachmentToSourceMapping.Remove(oAttachment);
                }

                m_bDirty = true;
                RefreshDropdown();
                LoadQuoteAttachmentInfo();
            }
        }

        /// <summary>
        /// Does nothing when there is no selection; otherwise only the first selected item is
        /// opened.
        /// </summary>
        private void OpenAttachment()
        {
            if (listViewData.SelectedItems.Count > 0)
            {
                // Retrieve the selected attachment from the tag value of the item
                QuoteAttachmentBase oAttachment = (QuoteAttachmentBase)listViewData.SelectedItems[0].Tag;

                ViewFile(oAttachment);
            }
        }

        /// <summary>
        /// Returns the Tag objects of the selected items in selection order. These are the same
        /// objects held in the working list and used as mapping keys.
        /// </summary>
        private QuoteAttachmentList GetSelectedItemsList()
        {
            QuoteAttachmentList oSelectedAttachments = new QuoteAttachmentList();

            foreach (ListViewItem oItem in listViewData.SelectedItems)
            {
                QuoteAttachmentBase oAttachment = new QuoteAttachmentBase();
                oAttachment = (QuoteAttachmentBase)oItem.Tag;
                oSelectedAttachments.Add(oAttachment);
            }

            return oSelectedAttachments;
        }

        /// <summary>
        /// Reads the whole file into a buffer sized to its length. AddAttachment calls this only
        /// for files under FILE_SIZE_LIMIT, so the length always fits the Int32 conversion.
        /// </summary>
        private byte[] StreamFile(string FileName)
        {
            byte[] bytFile = null;
            using (FileStream oFile = new FileStream(FileName, FileMode.Open, FileAccess.Read))
            {
                bytFile = new byte[oFile.Length];
                oFile.Read(bytFile, 0, Convert.ToInt32(oFile.Length));
                oFile.Close();
            }

            return bytFile;
        }

        /// <summary>
        /// Re-adds every entry so the combo box reflects the current lists, then puts back the
        /// previous selection. The flag keeps SelectedIndexChanged from reloading while Items.Clear
        /// leaves the combo box with no selected item.
        /// </summary>
        private void RefreshDropdown()
        {
            m_bProgrammaticallyUpdatingUI = true;

            AttachmentSourceInfo oOldSource = (AttachmentSourceInfo)cboSource.SelectedItem;

            cboSource.Items.Clear();
            foreach (AttachmentSourceInfo oSource in m_oAllSourceEntries)
                cboSource.Items.Add(oSource);

            cboSource.SelectedItem = oOldSource;

            m_bProgrammaticallyUpdatingUI = false;
        }

        #endregion

        #endregion

        #region Overrides of Control

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Designer

        /// <summary>
        /// Owns the context menu and image list, which Dispose releases through it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton toolStripButtonAdd;
        private System.Windows.Forms.ToolStripButton toolStripButtonEdit;
        private System.Windows.Forms.ToolStripButton toolStripButtonDelete;
        private System.Windows.Forms.ToolStripButton toolStripButtonView;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.Panel pnlListView;
        private System.Windows.Forms.ListView listViewData;
        private System.Windows.Forms.ImageList imagesThumbnails;
        private System.Windows.Forms.ColumnHeader colFileName;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colCreationDate;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripViews;
        private System.Windows.Forms.ToolStripMenuItem mnuDetails;
        private System.Windows.Forms.ToolStripMenuItem mnuIcons;
        private System.Windows.Forms.ToolStripSeparator mnuSeperator1;
        private System.Windows.Forms.ToolStripMenuItem mnuAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuDelete;
        private System.Windows.Forms.ToolStripMenuItem mnuOpen;
        private System.Windows.Forms.OpenFileDialog dlgOpenFile;
        private System.Windows.Forms.ColumnHeader colShowInReports;
        private System.Windows.Forms.Panel pnlOkButton;
        private System.Windows.Forms.Panel pnlCancelButton;
        private System.Windows.Forms.ToolStripComboBox cboSource;
        private System.Windows.Forms.ToolStripLabel tsSource;
        private System.Windows.Forms.ToolStripButton tsbAddInternal;
        private System.Windows.Forms.ToolStripMenuItem mnuAddInternal;
        private System.Windows.Forms.Panel pnlInternalOnlyTip;
        private System.Windows.Forms.Label lblInternalOnlyTip;
        private System.Windows.Forms.Panel pnlShowInReportTip;
        private System.Windows.Forms.Label lblShowInReportTip;

        /// <summary>
        /// Designer-built layout. Most text, images and sizes come from the form's resources
        /// through ApplyResources. The open-file dialog is set to allow multiple selection, which
        /// AddAttachment's loop relies on.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteAttachments));
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonAdd = new System.Windows.Forms.ToolStripButton();
            this.tsbAddInternal = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonEdit = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonView = new System.Windows.Forms.ToolStripButton();
            this.cboSource = new System.Windows.Forms.ToolStripComboBox();
            this.tsSource = new System.Windows.Forms.ToolStripLabel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlInternalOnlyTip = new System.Windows.Forms.Panel();
            this.lblInternalOnlyTip = new System.Windows.Forms.Label();
            this.pnlShowInReportTip = new System.Windows.Forms.Panel();
            this.lblShowInReportTip = new System.Windows.Forms.Label();
            this.pnlOkButton = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.pnlCancelButton = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlListView = new System.Windows.Forms.Panel();
            this.listViewData = new System.Windows.Forms.ListView();
            this.colFileName = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.colCreationDate = new System.Windows.Forms.ColumnHeader();
            this.colShowInReports = new System.Windows.Forms.ColumnHeader();
            this.contextMenuStripViews = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuIcons = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSeperator1 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAddInternal = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuOpen = new System.Windows.Forms.ToolStripMenuItem();
            this.imagesThumbnails = new System.Windows.Forms.ImageList(this.components);
            this.dlgOpenFile = new System.Windows.Forms.OpenFileDialog();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStrip1.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlInternalOnlyTip.SuspendLayout();
            this.pnlShowInReportTip.SuspendLayout();
            this.pnlOkButton.SuspendLayout();
            this.pnlCancelButton.SuspendLayout();
            this.pnlListView.SuspendLayout();
            this.contextMenuStripViews.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonAdd,
            this.tsbAddInternal,
            this.toolStripButtonEdit,
            this.toolStripButtonDelete,
            this.toolStripButtonView,
            this.cboSource,
            this.tsSource});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripButtonAdd
            // 
            resources.ApplyResources(this.toolStripButtonAdd, "toolStripButtonAdd");
            this.toolStripButtonAdd.Name = "toolStripButtonAdd";
            this.toolStripButtonAdd.Click += new System.EventHandler(this.toolStripButtonAdd_Click);
            // 
            // tsbAddInternal
            // 
            resources.ApplyResources(this.tsbAddInternal, "tsbAddInternal");
            this.tsbAddInternal.Name = "tsbAddInternal";
            this.tsbAddInternal.Click += new System.EventHandler(this.tsbAddInternal_Click);
            // 
            // toolStripButtonEdit
            // 
            resources.ApplyResources(this.toolStripButtonEdit, "toolStripButtonEdit");
            this.toolStripButtonEdit.Name = "toolStripButtonEdit";
            this.toolStripButtonEdit.Click += new System.EventHandler(this.toolStripButtonEdit_Click);
            // 
            // toolStripButtonDelete
            // 
            resources.ApplyResources(this.toolStripButtonDelete, "toolStripButtonDelete");
            this.toolStripButtonDelete.Name = "toolStripButtonDelete";
            this.toolStripButtonDelete.Click += new System.EventHandler(this.toolStripButtonDelete_Click);
            // 
            // toolStripButtonView
            // 
            resources.ApplyResources(this.toolStripButtonView, "toolStripButtonView");
            this.toolStripButtonView.Name = "toolStripButtonView";
            this.toolStripButtonView.Click += new System.EventHandler(this.toolStripButtonView_Click);
            // 
            // cboSource
            // 
            this.cboSource.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboSource.Name = "cboSource";
            resources.ApplyResources(this.cboSource, "cboSource");
            this.cboSource.SelectedIndexChanged += new System.EventHandler(this.cboSource_SelectedIndexChanged);
            // 
            // tsSource
            // 
            this.tsSource.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.tsSource.Name = "tsSource";
            resources.ApplyResources(this.tsSource, "tsSource");
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.pnlInternalOnlyTip);
            this.pnlButtons.Controls.Add(this.pnlShowInReportTip);
            this.pnlButtons.Controls.Add(this.pnlOkButton);
            this.pnlButtons.Controls.Add(this.pnlCancelButton);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlInternalOnlyTip
            // 
            this.pnlInternalOnlyTip.Controls.Add(this.lblInternalOnlyTip);
            resources.ApplyResources(this.pnlInternalOnlyTip, "pnlInternalOnlyTip");
            this.pnlInternalOnlyTip.Name = "pnlInternalOnlyTip";
            // 
            // lblInternalOnlyTip
            // 
            resources.ApplyResources(this.lblInternalOnlyTip, "lblInternalOnlyTip");
            this.lblInternalOnlyTip.ForeColor = System.Drawing.Color.Red;
            this.lblInternalOnlyTip.Name = "lblInternalOnlyTip";
            // 
            // pnlShowInReportTip
            // 
            this.pnlShowInReportTip.Controls.Add(this.lblShowInReportTip);
            resources.ApplyResources(this.pnlShowInReportTip, "pnlShowInReportTip");
            this.pnlShowInReportTip.Name = "pnlShowInReportTip";
            // 
            // lblShowInReportTip
            // 
            resources.ApplyResources(this.lblShowInReportTip, "lblShowInReportTip");
            this.lblShowInReportTip.Name = "lblShowInReportTip";
            // 
            // pnlOkButton
            // 
            this.pnlOkButton.Controls.Add(this.btnOK);
            resources.ApplyResources(this.pnlOkButton, "pnlOkButton");
            this.pnlOkButton.Name = "pnlOkButton";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // pnlCancelButton
            // 
            this.pnlCancelButton.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlCancelButton, "pnlCancelButton");
            this.pnlCancelButton.Name = "pnlCancelButton";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlListView
            // 
            this.pnlListView.Controls.Add(this.listViewData);
            resources.ApplyResources(this.pnlListView, "pnlListView");
            this.pnlListView.Name = "pnlListView";
            // 
            // listViewData
            // 
            this.listViewData.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colFileName,
            this.colDescription,
            this.colCreationDate,
            this.colShowInReports});
            this.listViewData.ContextMenuStrip = this.contextMenuStripViews;
            resources.ApplyResources(this.listViewData, "listViewData");
            this.listViewData.LargeImageList = this.imagesThumbnails;
            this.listViewData.Name = "listViewData";
            this.listViewData.UseCompatibleStateImageBehavior = false;
            this.listViewData.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listViewData_MouseDoubleClick);
            this.listViewData.MouseUp += new System.Windows.Forms.MouseEventHandler(this.listViewData_MouseUp);
            // 
            // colFileName
            // 
            resources.ApplyResources(this.colFileName, "colFileName");
            // 
            // colDescription
            // 
            resources.ApplyResources(this.colDescription, "colDescription");
            // 
            // colCreationDate
            // 
            resources.ApplyResources(this.colCreationDate, "colCreationDate");
            // 
            // colShowInReports
            // 
            resources.ApplyResources(this.colShowInReports, "colShowInReports");
            // 
            // contextMenuStripViews
            // 
            this.contextMenuStripViews.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuDetails,
            this.mnuIcons,
            this.mnuSeperator1,
            this.mnuAdd,
            this.mnuAddInternal,
            this.mnuEdit,
            this.mnuDelete,
            this.mnuOpen});
            this.contextMenuStripViews.Name = "contextMenuStripViews";
            resources.ApplyResources(this.contextMenuStripViews, "contextMenuStripViews");
            // 
            // mnuDetails
            // 
            this.mnuDetails.Name = "mnuDetails";
            resources.ApplyResources(this.mnuDetails, "mnuDetails");
            this.mnuDetails.Click += new System.EventHandler(this.mnuDetails_Click);
            // 
            // mnuIcons
            // 
            this.mnuIcons.Name = "mnuIcons";
            resources.ApplyResources(this.mnuIcons, "mnuIcons");
            this.mnuIcons.Click += new System.EventHandler(this.mnuIcons_Click);
            // 
            // mnuSeperator1
            // 
            this.mnuSeperator1.Name = "mnuSeperator1";
            resources.ApplyResources(this.mnuSeperator1, "mnuSeperator1");
            // 
            // mnuAdd
            // 
            this.mnuAdd.Name = "mnuAdd";
            resources.ApplyResources(this.mnuAdd, "mnuAdd");
            this.mnuAdd.Click += new System.EventHandler(this.mnuAdd_Click);
            // 
            // mnuAddInternal
            // 
            this.mnuAddInternal.Name = "mnuAddInternal";
            resources.ApplyResources(this.mnuAddInternal, "mnuAddInternal");
            this.mnuAddInternal.Click += new System.EventHandler(this.mnuAddInternal_Click);
            // 
            // mnuEdit
            // 
            this.mnuEdit.Name = "mnuEdit";
            resources.ApplyResources(this.mnuEdit, "mnuEdit");
            this.mnuEdit.Click += new System.EventHandler(this.mnuEdit_Click);
            // 
            // mnuDelete
            // 
            this.mnuDelete.Name = "mnuDelete";
            resources.ApplyResources(this.mnuDelete, "mnuDelete");
            this.mnuDelete.Click += new System.EventHandler(this.mnuDelete_Click);
            // 
            // mnuOpen
            // 
            this.mnuOpen.Name = "mnuOpen";
            resources.ApplyResources(this.mnuOpen, "mnuOpen");
            this.mnuOpen.Click += new System.EventHandler(this.mnuOpen_Click);
            // 
            // imagesThumbnails
            // 
            this.imagesThumbnails.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imagesThumbnails, "imagesThumbnails");
            this.imagesThumbnails.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // dlgOpenFile
            // 
            this.dlgOpenFile.Multiselect = true;
            resources.ApplyResources(this.dlgOpenFile, "dlgOpenFile");
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // FormQuoteAttachments
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlListView);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.toolStrip1);
            this.Name = "FormQuoteAttachments";
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlInternalOnlyTip.ResumeLayout(false);
            this.pnlInternalOnlyTip.PerformLayout();
            this.pnlShowInReportTip.ResumeLayout(false);
            this.pnlShowInReportTip.PerformLayout();
            this.pnlOkButton.ResumeLayout(false);
            this.pnlCancelButton.ResumeLayout(false);
            this.pnlListView.ResumeLayout(false);
            this.contextMenuStripViews.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
        #endregion
    }
}
