/*
 * Shows a quote's line items as rows and their attributes as columns in iGridAttributes, with a
 * collapsible iGridSettings grid that has one row per column, keyed by header text and tagged with
 * that column. The constructor picks one of three modes: plain display, approval of
 * inconsistencies, or sign-off. Load builds AttributeDisplayData on a separate thread when none
 * was passed in, then LoadColumns and LoadGrid fill both grids and apply the saved settings.
 * Columns listed in m_alInconsistentCols are highlighted yellow and can be shown on their own.
 * Closing writes the settings back when they are dirty, and btnEdit reloads the whole form after a
 * configurator edit.
 */
using System;
using System.Collections;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using System.Drawing;
using System.Collections.Generic;
using ZALDETIA.Errorhandler;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using TenTec.Windows.iGridLib;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public partial class FormAttributeDisplay : Form, IAttributeDisplay
    {

        private System.Windows.Forms.HelpProvider hpHelpProvider;

        /// <summary>
        /// Call HtmlHelp.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// Page in Html Help.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Attribute_Display_Form.htm";

        /// <summary>
        /// Passed to AttributeDisplayData in LoadXMLThread; the constructor overwrites this
        /// default.
        /// </summary>
        private bool m_bShowNonVisible = true;
        public FormAttributeDisplay(Icon icon, clsQuotation oQuote, clsApplicationObject oAppObject, bool GetAll, bool ShowNonVisible,
            AttributeDisplayData oAttributes, AttributeDisplayConfig oConfig, List<string> alInconsistencCols, bool bSharedAppFolderForTerminalServices, bool ProcessPreferences, bool signOffMode)
        {
            // Kept false until the constructor ends, so setting chkShowInconsistencies.Checked
            // below does not run chkShowInconsistencies_CheckChanged against grids that are still
            // empty.
            m_bInitialized = false;
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // Ties the form's help button and F1 to one topic in the compiled help file.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Yellow marks columns whose values differ between rows; the style with no settings is
            // assigned to reset columns that were highlighted earlier.
            m_oInconsistentColumnStyle = new iGCellStyle();
            m_oInconsistentColumnStyle.BackColor = System.Drawing.Color.Yellow;
            m_oNotInconsistentColumnStyle = new iGCellStyle();
            // Shared by every attribute-grid header: text wraps and trims with an ellipsis, and
            // the image at bottom right comes from imageList1 (index 0 for a preference match, 1
            // for a mismatch) and is set per column in LoadGrid.
            m_oColumnHeaderStyle = new iGColHdrStyle();
            m_oColumnHeaderStyle.TextFormatFlags = iGStringFormatFlags.WordBreak;
            m_oColumnHeaderStyle.TextTrimming = iGStringTrimming.EllipsisCharacter;
            m_oColumnHeaderStyle.TextAlign = iGContentAlignment.BottomLeft;
            m_oColumnHeaderStyle.ImageAlign = iGContentAlignment.BottomRight;
            m_oColumnHeaderStyle.ImageList = imageList1;
			// Row styles chosen in LoadGrid by level: top-level line items are italic, lower rows
			// are regular, and lower rows with no attribute records are light gray.
			m_oParentRowStyle = new iGCellStyle();
			m_oParentRowStyle.ImageAlign = iGContentAlignment.MiddleRight;
            m_oParentRowStyle.ImageList = imageList1;
            m_oParentRowStyle.Font = new Font(Font, FontStyle.Italic);
            m_oNormalRowStyle = new iGCellStyle();
            m_oNormalRowStyle.ImageAlign = iGContentAlignment.MiddleRight;
            m_oNormalRowStyle.ImageList = imageList1;
            m_oNormalRowStyle.Font = new Font(Font, FontStyle.Regular);
            m_oNoAttributeRowStyle = new iGCellStyle();
            m_oNoAttributeRowStyle.ImageAlign = iGContentAlignment.MiddleRight;
            m_oNoAttributeRowStyle.ImageList = imageList1;
            m_oNoAttributeRowStyle.BackColor = System.Drawing.Color.LightGray;
            this.Icon = icon;
            m_oQuote = oQuote;

            m_oAppObject = oAppObject;
            // The configurator ID is used by SetLineItem to tell window-and-door masters apart;
            // without DataAccess the field keeps its default value.
            if (m_oAppObject.DataAccess != null)
            {
                m_gWindowAndDoorConfiguratorID =
                    m_oAppObject.DataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor);
            }

            m_oalCustomColumns = new Hashtable();
            m_GetAllAttributes = GetAll;
            m_bShowNonVisible = ShowNonVisible;
            m_sUserName = m_oAppObject.User.UserName;
            m_bSharedAppFolderForTerminalServices = bSharedAppFolderForTerminalServices;
            // The settings grid stays hidden until chkShowSettings is checked.
            splitContainer1.Panel2Collapsed = true;
            m_bSignOffMode = signOffMode;

            // When attribute data is supplied outside sign-off mode, the form acts as an approval
            // dialog: the Accept button shows, the inconsistencies-only view starts checked, and
            // Close becomes Cancel, which returns without saving settings.
            if (oAttributes != null && !m_bSignOffMode)
            {
                m_bApproveInconsistency = true;
                chkShowInconsistencies.Checked = true;

                this.Text = GeneralUIResources.Strings.AttributeConsistencyCheckValidation;
                m_bUseCancelButton = true;
            }
            else
            {
                m_bApproveInconsistency = false;
            }

            // A null list is replaced by an empty one, so the Contains, Add and Remove calls later
            // on need no null checks.
            if (alInconsistencCols == null)
            {
                m_alInconsistentCols = new List<string>();
            }
            else
            {
                m_alInconsistentCols = alInconsistencCols;
            }

            m_oAdd = oAttributes;

            // our attribute display settings file
            if (oConfig == null)
            {
                // With no config supplied, a per-user config is built from the assembly location
                // and the user name.
                m_oSettings = new AttributeDisplayConfig(typeof(FormAttributeDisplay).Assembly.Location, m_sUserName);
            }
            else
            {
                m_oSettings = oConfig;
            }

            // Accept is shown only for approval or sign-off; Export is shown only in plain display
            // mode, and the application config can hide it there as well.
            pnlAcceptButton.Visible = m_bApproveInconsistency || m_bSignOffMode;
            pnlExportButton.Visible = !m_bApproveInconsistency && !m_bSignOffMode && !(m_oAppObject.AppConfig.HideExportButtonOnConsistencyCheck);
            this.ProcessPreferences = ProcessPreferences;
            // Sign-off mode adds an extra first grid row, frozen at the top, whose checkbox cells
            // the user must tick; data rows therefore start at index 1, which CellClick and
            // SetLineItem account for.
            if (m_bSignOffMode)
            {
                this.Text = GeneralUIResources.Strings.SignOffTitle;
                m_bUseCancelButton = true;

                iGridAttributes.Rows.Add(); // add signoff row

                m_oCheckBoxStyle = new iGCellStyle();
                m_oCheckBoxStyle.Type = iGCellType.CheckBox;
                m_oCheckBoxStyle.ImageAlign = iGContentAlignment.MiddleCenter;
                m_oCheckBoxStyle.TextAlign = iGContentAlignment.MiddleCenter;
                m_oCheckBoxStyle.SingleClickEdit = iGBool.False;
                iGridAttributes.FrozenArea.RowCount = 1;

                m_sDisclaimer = m_oAppObject.DataAccess.GetAttributeSignOffDisclaimer();
                // Stops at the first line item with non-empty limitations, breaking out of both
                // loops.
                foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                {
                    foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
                    {
                        if (!string.IsNullOrEmpty(oLineItem.Limitations))
                        {
                            m_bLimitationsExist = true;
                            break;
                        }
                    }

                    if (m_bLimitationsExist)
                    {
                        break;
                    }
                }

                btnContinue.Enabled = false;
                // If limitations exist, Continue opens FormLimitationSignOff; otherwise any
                // disclaimer is shown in the panel on this form instead.
                if (m_bLimitationsExist)
                {
                    btnContinue.Text = GeneralUIResources.Strings.NextButton;
                }
                else
                {
                    if (!string.IsNullOrEmpty(m_sDisclaimer))
                    {
                        pnlDisclaimer.Visible = true;
                        lblDisclaimer.Text = m_sDisclaimer;
                    }
                }
            }
            if (m_bUseCancelButton)
            {
                buttonClose.Text = GeneralUIResources.Strings.Cancel;
            }

            //Header  text
            iGridSettings.Header.Cells[0, 0].Value = GeneralUIResources.Strings.Attribute;
            // Header cells are matched to the column keys Name, Include and ConsistencyCheck
            // defined in InitializeComponent.
            iGridSettings.Header.Cells[0, 1].Value = GeneralUIResources.Strings.Include;
            iGridSettings.Header.Cells[0, 2].Value = GeneralUIResources.Strings.IncludeinConsistencyCheck;


            m_bInitialized = true;
        }

        /// <summary>
        /// Also called again by btnEdit_Click after Resetdata, so every step here must work on
        /// grids that have just been cleared.
        /// </summary>
        private void FormAttributeDisplay_Load(object sender, EventArgs e)
        {
            if (!m_bSignOffMode)
            {
                // In sign-off mode the grid stays editable so the checkboxes in row 0 can be
                // ticked.
                iGridAttributes.ReadOnly = true;
            }

            // While this flag is set, chkShowInconsistencies_CheckChanged returns early, so the
            // Checked changes below only update the checkbox and leave the columns alone.
            m_bFormLoading = true;

            // The thread runs LoadXMLThread, which fills m_oAdd or stores its exception; the lines
            // below read both fields, and a stored exception is rethrown here wrapped in a new
            // one.
            ASITBox.Show(new Thread(LoadXMLThread), GeneralUIResources.Strings.LoadingXML, this.Text);
            if (m_ThreadedException == null)
            {
                LoadColumns(m_oAdd);
                LoadGrid(m_oAdd);
            }
            else
            {
                throw new Exception(GeneralUIResources.Strings.UnhandledExceptionWhileDisplayingAttributeData, m_ThreadedException);
            }

            // Recomputes the inconsistent columns against the current settings. If there are any,
            // every column is hidden through its settings-row Tag, and then only the inconsistent
            // columns and the line-number column are shown.
            m_alInconsistentCols = m_oAdd.GetInconsistentCols(m_oSettings.Settings);
            if (m_alInconsistentCols.Count > 0)
            {
                lblMessage.Visible = true;
                lblMessage.Text = GeneralUIResources.Strings.IncosistenciesExist;
                if (m_bApproveInconsistency && pnlAcceptButton.Visible)
                {
                    lblMessage.Text += GeneralUIResources.Strings.ClickAcceptToContinue;
                }

                foreach (iGRow oRow in iGridSettings.Rows)
                {
                    ((iGCol)oRow.Tag).Visible = false;
                }

                DisplayInconsistentCols();

                chkShowInconsistencies.Checked = true;
            }
            else
            {
                lblMessage.Visible = false;
                chkShowInconsistencies.Checked = false;
            }

            m_bFormLoading = false;

            // The first data row is the default edit target until a cell is clicked.
            m_iAttributeDisplayRowIndex = 0;
            ShowOrHideEditPanel();

            this.Text = GeneralUIResources.Strings.AttributeDisplay;
            chkShowInconsistencies.Text = GeneralUIResources.Strings.ShowInconsistenciesOnly;
            chkShowSettings.Text = GeneralUIResources.Strings.ShowSettings;
            lblPreferenceMatches.Text = GeneralUIResources.Strings.PreferenceMatches;
            lblPreferenceMismatch.Text = GeneralUIResources.Strings.PreferenceMismatch;
            btnEdit.Text = GeneralUIResources.Strings.Edit;
            btnExport.Text = GeneralUIResources.Strings.Export;
            btnContinue.Text = GeneralUIResources.Strings.Accept;
            buttonClose.Text = GeneralUIResources.Strings.CloseButton;

            // Outside sign-off mode row 0 has no checkbox cells, so this leaves Continue enabled.
            CheckAllAttributesSignedOff();
        }

        /// <summary>
        /// Column 0 holds the attribute name and has no effect on the columns, so edits to it and
        /// to the header are ignored.
        /// </summary>
        private void iGridSettings_EditCell(object sender, iGAfterCommitEditEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColIndex <= 0)
            {
                return;
            }

            iGRow oRow = iGridSettings.Rows[e.RowIndex];
            if (oRow == null)
            {
                return;
            }

            iGCell cell = oRow.Cells[e.ColIndex];
            if (cell.ColKey == "Include")
            {
                // In the full view, Include toggles the column's visibility, except for a column
                // that is both consistency-checked and actually inconsistent; that column keeps
                // its current visibility.
                iGCol oColumn = (iGCol)oRow.Tag;
                if (!chkShowInconsistencies.Checked)
                {
                    // don't allow non-visible columns to re-appear
                    if (!(bool)iGridSettings.Rows[oColumn.Text.ToString()].Cells["ConsistencyCheck"].Value || !m_oAdd.CheckColumnInconsistent(oColumn.Text.ToString()))
                    {
                        oColumn.Visible = (bool)cell.Value;
                    }
                }

                m_SettingsDirty = true;
            }
            else if (cell.ColKey == "ConsistencyCheck")
            {
                // Turning the check on always shows the column, yellow only if its values differ.
                // Turning it off shows the column only in the full view when Include is ticked.
                // The list is updated either way, so the next inconsistencies-only view uses it.
                iGCol oColumn = (iGCol)oRow.Tag;
                iGCellStyle Style;
                bool bVisible;

                if ((bool)cell.Value)
                {
                    bVisible = true;

                    if (m_oAdd.CheckColumnInconsistent(oColumn.Text.ToString()))
                    {
                        Style = m_oInconsistentColumnStyle;
                    }
                    else
                    {
                        Style = m_oNotInconsistentColumnStyle;
                    }

                    m_alInconsistentCols.Add(oColumn.Text.ToString());
                }
                else
                {
                    // don't allow non-visible columns to re-appear
                    if (!chkShowInconsistencies.Checked &&
                        (bool)iGridSettings.Rows[oColumn.Text.ToString()].Cells["Include"].Value)
                    {
                        bVisible = true;
                    }
                    else
                    {
                        bVisible = false;
                    }

                    Style = m_oNotInconsistentColumnStyle;

                    m_alInconsistentCols.Remove(oColumn.Text.ToString());
                }

                oColumn.Visible = bVisible;
                oColumn.CellStyle = Style;

                m_SettingsDirty = true;
            }
            // Any change to visibility may leave no visible column, so the edit panel is
            // re-evaluated.
            ShowOrHideEditPanel();
        }

        private void chkShowSettings_CheckedChanged(object sender, EventArgs e)
        {
            splitContainer1.Panel2Collapsed = !chkShowSettings.Checked;
            ShowOrHideEditPanel();
        }

        private void chkShowInconsistencies_CheckChanged(object sender, EventArgs e)
        {
            // Ignored during construction and while Load sets the checkbox itself.
            if (!m_bInitialized || m_bFormLoading)
            {
                return;
            }

            if (chkShowInconsistencies.Checked)
            {
                // show only columns that differ
                if (m_SettingsDirty)
                {
                    UpdateSettings();
                    m_alInconsistentCols = m_oAdd.GetInconsistentCols(m_oSettings.Settings);
                }

                foreach (iGRow oRow in iGridSettings.Rows)
                {
                    ((iGCol)oRow.Tag).Visible = false;
                }
                DisplayInconsistentCols();
            }
            else
            {
                // Restores each column to its Include value, looking up its settings row by header
                // text. Columns that are consistency-checked and inconsistent are skipped and stay
                // visible from the inconsistencies-only view.
                foreach (iGCol oColumn in iGridAttributes.Cols)
                {
                    // don't allow non-visible columns to re-appear
                    string x = oColumn.Text.ToString();
                    if ((bool)iGridSettings.Rows[x].Cells["ConsistencyCheck"].Value && m_oAdd.CheckColumnInconsistent(x))
                    {
                        continue;
                    }
                    oColumn.Visible = (bool)iGridSettings.Rows[x].Cells["Include"].Value;
                }
            }

            ShowOrHideEditPanel();
        }

        /// <summary>
        /// Writes the visible columns, in grid column order, as ASCII CSV: first a header line,
        /// then one line per grid row, including the sign-off row in sign-off mode. Every field is
        /// followed by a comma, so each line ends with one.
        /// </summary>
        private void btnExport_Click(object sender, EventArgs e)
        {
            SaveFileDialog sfdExport = new SaveFileDialog();

            sfdExport.Filter = @"*.csv|*.csv|*.*|*.*";

            if (sfdExport.ShowDialog(this) == DialogResult.OK)
            {
                string sFile = sfdExport.FileName;
                string sLine = "";

                ASCIIEncoding encoding = new ASCIIEncoding();
                FileStream oFile = null;

                try
                {
                    // Only a failure to create the file is reported here; the method then returns
                    // and nothing is written.
                    oFile = new FileStream(sFile, FileMode.Create, FileAccess.Write);
                }
                catch (Exception exp)
                {
                    ErrorHandler MyError = new ErrorHandler(exp);
                    MyError.ShowDialog();
                    MyError.Dispose();
                    return;
                }

                foreach (iGCol oColumn in iGridAttributes.Cols)
                {
                    if (oColumn.Visible)
                    {
                        string sText = oColumn.Text.ToString();
                        if (sText.Contains(","))
                        {
                            sText = '\"' + sText + '\"';
                        }

                        sLine = sLine + sText + ',';
                    }
                }
                sLine += Environment.NewLine;
                // The byte count is sLine.Length, which matches the encoded size because
                // ASCIIEncoding produces one byte per character.
                oFile.Write(encoding.GetBytes(sLine), 0, sLine.Length);

                foreach (iGRow oRow in iGridAttributes.Rows)
                {
                    sLine = "";
                    foreach (iGCol oCol in iGridAttributes.Cols)
                    {
                        if (oCol.Visible)
                        {
                            string sText = "";
                            object oValue = iGridAttributes.Cells[oRow.Index, oCol.Index].Value;
                            if (oValue != null)
                            {
                                // Line breaks and tabs inside a value become spaces, keeping each
                                // grid row on one CSV line.
                                sText = oValue.ToString().Replace(Environment.NewLine, " ").Replace("\t", " ");
                            }

                            // A value with a comma is wrapped in double quotes, and its own double
                            // quotes become two single quotes; for example a,"b" is written as
                            // "a,''b''".
                            if (sText.Contains(","))
                            {
                                sText = '\"' + sText.Replace("\"", "''") + '\"';
                            }

                            sLine = sLine + sText + ",";
                        }
                    }

                    sLine += Environment.NewLine;
                    oFile.Write(encoding.GetBytes(sLine), 0, sLine.Length);
                }

                if (oFile != null)
                {
                    oFile.Flush();
                    oFile.Close();
                    oFile.Dispose();
                    oFile = null;
                }
            }
        }

        /// <summary>
        /// In Cancel mode the dialog closes without saving settings; otherwise dirty settings are
        /// saved and the result is OK.
        /// </summary>
        private void buttonClose_Click(object sender, EventArgs e)
        {
            if (m_bUseCancelButton)
            {
                DialogResult = DialogResult.Cancel;
                return;
            }
            SaveSettingsXML();

            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// The button's DialogResult is OK, which WinForms assigns to the form before raising
        /// Click, so DialogResult is already OK on entry.
        /// </summary>
        private void btnContinue_Click(object sender, EventArgs e)
        {
            if (m_bSignOffMode && m_bLimitationsExist)
            {
                using (FormLimitationSignOff frm = new FormLimitationSignOff())
                {
                    DialogResult rc;
                    frm.Initialize(m_sDisclaimer, m_oQuote, Icon);

                    // Abort sets DialogResult to None and keeps this form open; OK and Cancel
                    // close it with that result, and any other result leaves it at OK.
                    rc = frm.ShowDialog(this);
                    if (rc == DialogResult.OK)
                    {
                        DialogResult = rc;
                    }
                    else if (rc == DialogResult.Abort)
                    {
                        DialogResult = DialogResult.None;
                    }
                    else if (rc == DialogResult.Cancel)
                    {
                        DialogResult = DialogResult.Cancel;
                    }
                }
            }

            // Settings are saved whenever the form will close, including when the limitation
            // dialog was cancelled.
            if (DialogResult != DialogResult.None)
            {
                SaveSettingsXML();
            }
        }

        private void iGridAttributes_ColOrderChanged(object sender, iGColOrderChangedEventArgs e)
        {
            // Column order is written to the settings through iGCol.Order in UpdateSettings, so a
            // reorder must mark them dirty.
            m_SettingsDirty = true;
        }

        private void iGridAttributes_AfterCommitEdit(object sender, iGAfterCommitEditEventArgs e)
        {
            // Only checkbox cells in the sign-off row can change whether Continue is enabled.
            if (e.RowIndex != 0)
            {
                return;
            }

            iGCell cell = iGridAttributes.Cells[e.RowIndex, e.ColIndex];
            if (cell == null || cell.Type != iGCellType.CheckBox)
            {
                return;
            }

            CheckAllAttributesSignedOff();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            // Edits only when at most one cell is selected; otherwise it shows a message.
            if (iGridAttributes.SelectedCells.Count <= 1)
            {
                // SetLineItem overwrites m_iAttributeDisplayRowIndex with a line-item-master
                // index, so the grid row index is saved and restored around the call.
                int iSavedAttributeDisplayRowIndex = m_iAttributeDisplayRowIndex;

                SaveHeightOfAttributeDisplayRows();
                SetLineItem();
                bool rc = false;
                if (m_iAttributeDisplayRowIndex > -1)
                {
                    // The configurator handler receives the master index and the quote; a true
                    // result means the quote changed, so the form clears everything, reruns Load
                    // and restores the row heights saved beforehand.
                    rc = OnLaunchConfigurator(m_iAttributeDisplayRowIndex, m_oQuote);
                }
                else
                {
                    ZALDETIABox.Show(GeneralUIResources.Strings.ThisLineItemCannotBeEdited, GeneralUIResources.Strings.EditLineItems, MessageBoxButtons.OK);
                }
                m_iAttributeDisplayRowIndex = iSavedAttributeDisplayRowIndex;

                if (rc)
                {
                    Resetdata();
                    FormAttributeDisplay_Load(sender, e);
                    ResetHeightOfAttribueDisplayRows();
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(GeneralUIResources.Strings.YouHaveSelectedMultipleLineItems, GeneralUIResources.Strings.EditLineItems, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void iGridAttributes_CellDoubleClick(object sender, EventArgs e)
        {
            // Double-click editing, the tooltip and the edit panel all depend on
            // AllowEditLineItem.
            if (AllowEditLineItem)
            {
                btnEdit_Click(sender, e);
            }
        }

        private void iGridAttributes_CellMouseEnter(object sender, EventArgs e)
        {
            if (AllowEditLineItem)
            {
                ttpIGridEditLineItem.ShowAlways = true;
                ttpIGridEditLineItem.SetToolTip(iGridAttributes, GeneralUIResources.Strings.DoubleClickOnaLineItemToEdit);
            }
        }

        private void iGridAttributes_CellClick(object sender, EventArgs e)
        {
            // In sign-off mode one is subtracted so the index counts data rows only; for example
            // grid row 3 is stored as 2, and SetLineItem adds the one back before reading the
            // row's Tag.
            m_iAttributeDisplayRowIndex = iGridAttributes.CurRow.Index;
            if (m_bSignOffMode)
            {
                m_iAttributeDisplayRowIndex--;
            }
        }

        /// <summary>
        /// Shown by LoadGrid only when at least one attribute record carries preference
        /// information; image 0 is the match icon and image 1 the mismatch icon.
        /// </summary>
        private void DisplayPreferenceLegend()
        {
            picPreferenceMatches.Visible = true;
            picPreferenceMatches.Image = imageList1.Images[0];
            picPreferenceMismatch.Visible = true;
            picPreferenceMismatch.Image = imageList1.Images[1];
            lblPreferenceMatches.Visible = true;
            lblPreferenceMismatch.Visible = true;
        }

        public event LaunchConfigurator OnLaunchConfigurator;

        /// <summary>
        /// Handlers accumulate in m_oLaunchDelegate, and the event is replaced by one delegate
        /// wrapping that chain, so invoking it runs every handler and returns the value of the last
        /// one added.
        /// </summary>
        void IAttributeDisplay.SetLaunchConfiguratorHandler(LaunchConfigurator oLaunchDelegate)
        {
            m_oLaunchDelegate += oLaunchDelegate;
            OnLaunchConfigurator = new LaunchConfigurator(m_oLaunchDelegate);
        }

        /// <summary>
        /// Runs off the UI thread. Config flags default to false when there is no app config, and
        /// data is built from the quote only if none was supplied or Resetdata cleared it.
        /// </summary>
        private void LoadXMLThread()
        {
            bool bIncludeAllConfiguratorsInAttributeDisplay = false;

            bool bHideParentAttributes = false;

            bool bHideAccessoryAttributes = false;
            if (m_oAppObject != null && m_oAppObject.AppConfig != null)
            {
                bIncludeAllConfiguratorsInAttributeDisplay = m_oAppObject.AppConfig.IncludeAllConfiguratorsInAttributeDisplay;
                bHideParentAttributes = m_oAppObject.AppConfig.HideParentAttributes;
                bHideAccessoryAttributes = m_oAppObject.AppConfig.HideAccessoryAttributes;
            }

            try
            {
                if (m_oAdd == null)
                {
                    m_oAdd = new AttributeDisplayData(m_oQuote, m_gWindowAndDoorConfiguratorID, m_GetAllAttributes,
                        bIncludeAllConfiguratorsInAttributeDisplay, m_bShowNonVisible,
                        m_oAppObject.User.ValidateSecurity("HideLinesForInaccessibleBrands"), ProcessPreferences,
                        m_oAppObject.AppConfig.HideAdditionalLinesInAttributeDisplay,
                        bHideParentAttributes, bHideAccessoryAttributes);
                }
            }
            catch (Exception exp)
            {
                // Caught here and rethrown by FormAttributeDisplay_Load on the UI thread.
                m_ThreadedException = exp;
            }
        }
        /// <summary>
        /// Adds one grid row per AttributeDisplayRow and keeps that row in the grid row's Tag for
        /// SetLineItem. The fixed columns are filled at the indexes LoadColumns set, and attribute
        /// values are filled through m_oalCustomColumns.
        /// </summary>
        private void LoadGrid(AttributeDisplayData oAdd)
        {
            bool bDisplayPreferenceLegend = false;

            using (System.Drawing.Graphics g = CreateGraphics())
            {
                foreach (AttributeDisplayRow oRow in oAdd.AttributeDisplayRows)
                {
                    iGRow iRow = iGridAttributes.Rows.Add();
                    iRow.CellStyle.ReadOnly = iGBool.False;
                    // Row height is 18 pixels at 96 DPI, scaled to the screen; at 144 DPI a row is
                    // 27 pixels high.
                    iRow.Height = Convert.ToInt32(18f * g.DpiY / 96f);

                    iRow.Cells[0].Value = oRow.LineNumber;
                    iRow.Cells[m_iUnitTypeColIndex].Value = oRow.UnitType;
                    // Description is indented two spaces per level, so a level-2 row gets four
                    // leading spaces.
                    iRow.Cells[m_iDescriptionColIndex].Value = new String(' ', oRow.Level * 2) + oRow.Description;
                    iRow.Cells[m_iRoomColIndex].Value = oRow.RoomLocation;
                    iRow.Cells[4].Value = oRow.Quantity;

                    iGCellStyle cellStyle;
                    if (oRow.Level == 0)
                    {
                        // main line item;
                        cellStyle = m_oParentRowStyle;
                    }
                    else if (oRow.AttributeDisplay.Count == 0)
                    {
                        // accessory line with no attribute display config info
                        cellStyle = m_oNoAttributeRowStyle;
                    }
                    else
                    {
                        // accesories line with attribute display info
                        cellStyle = m_oNormalRowStyle;

                        foreach (AttributeDisplayRecord oRecord in oRow.AttributeDisplay)
                        {
                            string sKey;
                            // Records are matched to columns by ColumnHeaderName, or by
                            // DisplayName when the header name is empty; these are the names
                            // LoadColumns registered.
                            if (string.IsNullOrEmpty(oRecord.ColumnHeaderName))
                            {
                                sKey = oRecord.DisplayName;
                            }
                            else
                            {
                                sKey = oRecord.ColumnHeaderName;
                            }
                            iGCol oCol = (iGCol)m_oalCustomColumns[sKey];
                            iGCell oCell = iRow.Cells[oCol.Index];
                            // An answer of "-1" is shown as an empty cell.
                            if (oRecord.AnswerName == "-1")
                            {
                                oCell.Value = string.Empty;
                            }
                            else
                            {
                                oCell.Value = oRecord.AnswerName;
                            }

                            if (oRecord.MatchesPreference != null)
                            {
                                bDisplayPreferenceLegend = true;
                                int ImageIndex;
                                int? ColumnImageIndex = null;

                                // The cell shows the match or mismatch icon. The column header
                                // takes the mismatch icon as soon as any cell mismatches, and a
                                // later match cannot change it back; for example cells that match,
                                // mismatch and match leave the header at index 1.
                                if ((bool)oRecord.MatchesPreference)
                                {
                                    ImageIndex = 0;
                                    if (oCol.ImageIndex != 1)
                                        ColumnImageIndex = 0;
                                }
                                else
                                {
                                    ImageIndex = 1;
                                    ColumnImageIndex = 1;
                                }
                                oCell.ImageIndex = ImageIndex;
                                if (ColumnImageIndex != null)
                                {
                                    oCol.ImageIndex = (int)ColumnImageIndex;
                                }
                            }
                        }
                    }
                    iRow.CellStyle = cellStyle;
                    iRow.Tag = oRow;
                }
            }

            if (bDisplayPreferenceLegend)
            {
                DisplayPreferenceLegend();
            }
            // Runs after every row has been added, so the sign-off row is left as it is.
            ReadOnlyRows();
        }
        /// <summary>
        /// The settings row is keyed by header text and tagged with its column. This key is how
        /// every other method finds a column's settings, so header texts must be unique.
        /// </summary>
        private void AddColumnToSettingsGrid(iGCol Column, string HeaderText)
        {
            iGRow oRow = iGridSettings.Rows.Add();
            oRow.Cells["Name"].Value = HeaderText;
            oRow.Cells["Include"].Value = true;
            oRow.Cells["ConsistencyCheck"].Value = false;
            oRow.Cells["Name"].ReadOnly = iGBool.False;
            oRow.Cells["ConsistencyCheck"].Enabled = iGBool.True;
            oRow.Key = HeaderText;
            oRow.Tag = Column;
        }
        /// <summary>
        /// Adds five fixed columns in one of two orders, then one column per attribute name. The
        /// indexes of the unit-type, description and room columns are stored for LoadGrid; line
        /// number is always at index 0 and quantity at index 4.
        /// </summary>
        private void LoadColumns(AttributeDisplayData oAdd)
        {
            List<string> oColumnList = oAdd.GetUnquieColumnNames();

            iGCol oCol;
            string[] sRequiredColumns;
            if (m_oAppObject.AppConfig.AttributeDisplayRoomColumnAfterLineNumber)
            {
                // With the room column second, the first two columns stay frozen.
                iGridAttributes.FrozenArea.ColCount = 2;
                sRequiredColumns = new string[] { GeneralUIResources.Strings.LineNum, m_oAppObject.AppConfig.CommentRoomFieldTitle, GeneralUIResources.Strings.LineType, GeneralUIResources.Strings.Description, GeneralUIResources.Strings.Quantity };
                m_iRoomColIndex = 1;
                m_iUnitTypeColIndex = 2;
                m_iDescriptionColIndex = 3;
            }
            else
            {
                sRequiredColumns = new string[] { GeneralUIResources.Strings.LineNum, GeneralUIResources.Strings.LineType, GeneralUIResources.Strings.Description, m_oAppObject.AppConfig.CommentRoomFieldTitle, GeneralUIResources.Strings.Quantity };
                m_iUnitTypeColIndex = 1;
                m_iDescriptionColIndex = 2;
                m_iRoomColIndex = 3;
            }

            for (int i = 0; i < sRequiredColumns.Length; i++)
            {
                string sCol = sRequiredColumns[i];
                oCol = iGridAttributes.Cols.Add();
                oCol.Text = sCol;
                // Description is 250 wide and the other fixed columns 100, until saved widths are
                // applied in LoadSettingsXML.
                oCol.Width = (i == m_iDescriptionColIndex) ? 250 : 100;
                oCol.Visible = true;
                oCol.ColHdrStyle = m_oColumnHeaderStyle;
                AddColumnToSettingsGrid(oCol, sCol);

                if (i == 0)
                {
                    // The line-number column is remembered so LoadSettingsXML can keep it at order
                    // 0.
                    m_oLineNumberColumn = oCol;
                }
            }

            // set all cells to editable if in signOffMode
            if (m_bSignOffMode)
            {
                foreach (iGCell oCell in iGridAttributes.Rows[0].Cells)
                {
                    oCell.ReadOnly = iGBool.False;
                }
            }

            foreach (string sCol in oColumnList)
            {
                oCol = iGridAttributes.Cols.Add();
                oCol.Text = sCol;
                oCol.Width = 100;
                // In approval mode attribute columns start hidden; LoadSettingsXML and
                // DisplayInconsistentCols later show the inconsistent ones.
                oCol.Visible = !m_bApproveInconsistency;
                oCol.ColHdrStyle = m_oColumnHeaderStyle;

                // Hashtable.Add throws on a duplicate key, so the attribute names must be
                // distinct.
                m_oalCustomColumns.Add(sCol, oCol);

                // In sign-off mode each inconsistent column gets an editable checkbox in row 0,
                // and CheckAllAttributesSignedOff requires every one of them to be ticked.
                if (m_bSignOffMode && m_alInconsistentCols.Contains(sCol))
                {
                    iGridAttributes.Rows[0].Cells[oCol.Index].Style = m_oCheckBoxStyle;
                    iGridAttributes.Rows[0].Cells[oCol.Index].ReadOnly = iGBool.False;
                }

                AddColumnToSettingsGrid(oCol, sCol);
            }

            // Consistency columns from the data start checked. The checkbox is disabled when the
            // user is a Manufacturer or the column is not in LockedConsistencyColumns, and
            // disabled cells are the only ones that LoadSettingsXML overrides from the file.
            foreach (string sCol in oAdd.ConsistencyColumns)
            {
                iGridSettings.Rows[sCol].Cells["ConsistencyCheck"].Value = true;
                if (m_oAppObject.User.Manufacturer || !oAdd.LockedConsistencyColumns.Contains(sCol))
                {
                    iGridSettings.Rows[sCol].Cells["ConsistencyCheck"].Enabled = iGBool.False;
                }
            }

            // Uses the approval flag set by the constructor, so in approval mode the settings file
            // is not read.
            LoadSettingsXML();

            // m_oAdd is set by this point in Load, so outside sign-off mode this sets approval
            // mode; a later reload from btnEdit_Click then skips the settings file and forces the
            // inconsistent columns visible.
            if (m_oAdd != null && !m_bSignOffMode)
            {
                m_bApproveInconsistency = true;
            }
            else
            {
                m_bApproveInconsistency = false;
            }
            // Recomputed here only in sign-off mode.
            if (!m_bApproveInconsistency)
            {
                m_alInconsistentCols = m_oAdd.GetInconsistentCols(m_oSettings.Settings);
            }
        }
        private void DisplayInconsistentCols()
        {
            // The line-number column always stays visible. Columns not in the list get the plain
            // style, but their visibility is left as it was, so callers hide everything first.
            iGridAttributes.Cols[0].Visible = true;
            if (m_oAppObject.AppConfig.AttributeDisplayRoomColumnAfterLineNumber)
            {
                iGridAttributes.Cols[1].Visible = true;
                iGridAttributes.Cols[m_iRoomColIndex].Visible = true;
            }

            iGCellStyle Style;

            foreach (iGCol oColumn in iGridAttributes.Cols)
            {
                if (m_alInconsistentCols.Contains(oColumn.Text.ToString()))
                {
                    Style = m_oInconsistentColumnStyle;
                    oColumn.Visible = true;
                }
                else
                {
                    Style = m_oNotInconsistentColumnStyle;
                }

                oColumn.CellStyle = Style;
            }
        }
        /// <summary>
        /// Rebuilds the whole config from the settings grid, reading cells by position: 0 name, 1
        /// include, 2 consistency check. Order is the column's current display order, and a width
        /// is stored only for the room column.
        /// </summary>
        private void UpdateSettings()
        {
            m_oSettings.ClearSettings();

            foreach (iGRow oRow in iGridSettings.Rows)
            {
                AttributeConfigSetting oSetting = new AttributeConfigSetting();
                iGCol oCol = (iGCol)oRow.Tag;

                oSetting.Name = oRow.Cells[0].Text;
                oSetting.Enabled = (bool)oRow.Cells[1].Value;
                oSetting.Order = oCol.Order;
                oSetting.CheckConsistency = (bool)oRow.Cells[2].Value;

                // A disabled consistency cell is flagged, so LoadSettingsXML will apply its saved
                // value later.
                if (oRow.Cells[2].Enabled == iGBool.False)
                {
                    oSetting.ConsistnecyCheckEnabled = true;
                }

                if (oCol.Index == m_iRoomColIndex)
                {
                    oSetting.ColumnWidth = oCol.Width;
                }

                m_oSettings.AddSetting(oSetting);
            }
        }
        /// <summary>
        /// Reads the file only outside approval mode. A read failure is shown and returns before
        /// any setting or UpdateSettings is applied.
        /// </summary>
        private void LoadSettingsXML()
        {
            try
            {
                if (!m_bApproveInconsistency)
                {
                    m_oSettings.LoadSettingsXML(m_bSharedAppFolderForTerminalServices, m_oAppObject.AppConfig.TerminalServerDatabaseDirectory);
                }
            }
            catch (Exception exp)
            {
                ErrorHandler MyError = new ErrorHandler(exp);
                MyError.ShowDialog();
                MyError.Dispose();
                return;
            }

            foreach (AttributeConfigSetting oSetting in m_oSettings.Settings)
            {
                iGRow oRow = null;
                // Saved settings for columns that no longer exist are skipped.
                if (iGridSettings.Rows.KeyExists(oSetting.Name))
                {
                    oRow = iGridSettings.Rows[oSetting.Name];
                }

                if (oRow == null)
                {
                    continue;
                }

                iGCol oColumn = (iGCol)oRow.Tag;

                oRow.Cells["Name"].Value = oSetting.Name;
                oRow.Cells["Include"].Value = oSetting.Enabled;
                oColumn.Visible = oSetting.Enabled;
                try
                {
                    // The line-number column is forced to order 0 and every other column to at
                    // least 1; for example a saved order of 0 for Quantity becomes 1. Errors from
                    // setting the order are ignored.
                    if (oSetting.Order >= 0)
                    {
                        oColumn.Order = (oColumn == m_oLineNumberColumn) ? 0 : Math.Max(oSetting.Order, 1);
                    }
                }
                catch
                {
                }
                // Saved consistency values apply only to cells the code disabled, and only when
                // the file flagged them.
                if (oRow.Cells["ConsistencyCheck"].Enabled == iGBool.False && oSetting.ConsistnecyCheckEnabled)
                {
                    oRow.Cells["ConsistencyCheck"].Value = oSetting.CheckConsistency;
                }

                // Zero or a negative value keeps the width set in LoadColumns.
                if (oSetting.ColumnWidth > 0)
                {
                    oColumn.Width = oSetting.ColumnWidth;
                }
            }

            // Looks up each name in m_oalCustomColumns, so the list must hold only attribute
            // column names.
            if (m_bApproveInconsistency)
            {
                // ensure all columns wiht differences are displayed
                foreach (string column in m_alInconsistentCols)
                {
                    ((iGCol)m_oalCustomColumns[column]).Visible = true;
                }
            }

            // Rewrites the config from the grid, so names and rows dropped above are removed from
            // the config.
            UpdateSettings();   // assumes data coming into this method is in a valid state
        }

        private void SaveSettingsXML()
        {
            // Nothing is written unless an edit, a column reorder or a consistency change set the
            // dirty flag.
            if (m_SettingsDirty)
            {
                try
                {
                    UpdateSettings();
                    m_oSettings.SaveSettingsXML(m_bSharedAppFolderForTerminalServices, m_oAppObject.AppConfig.TerminalServerDatabaseDirectory);
                }
                catch (Exception exp)
                {
                    ErrorHandler MyError = new ErrorHandler(exp);
                    MyError.ShowDialog();
                    MyError.Dispose();
                }
            }
        }

        // Ensures all attributes are signed off
        private void CheckAllAttributesSignedOff()
        {
            // With no rows, Continue is enabled.
            bool bEnabled = true;
            if (iGridAttributes.Rows.Count == 0)
            {
                btnContinue.Enabled = bEnabled;
                return;
            }
            // Only checkbox cells count, and a null value counts as unticked; a row 0 without
            // checkbox cells leaves Continue enabled.
            foreach (iGCell cell in iGridAttributes.Rows[0].Cells)
            {
                if (cell.Type != iGCellType.CheckBox)
                {
                    continue;
                }

                if (cell.Value == null || !((bool)cell.Value))
                {
                    bEnabled = false;
                    break;
                }
            }
            btnContinue.Enabled = bEnabled;
        }
        private iGCellStyle m_oInconsistentColumnStyle;
        private iGCellStyle m_oNotInconsistentColumnStyle;
        private iGColHdrStyle m_oColumnHeaderStyle;
        private iGCellStyle m_oParentRowStyle;
        private iGCellStyle m_oNoAttributeRowStyle;
        private iGCellStyle m_oNormalRowStyle;
        private iGCellStyle m_oCheckBoxStyle;
        /// <summary>
        /// Maps each attribute column name to its iGCol in iGridAttributes, filled by LoadColumns
        /// and cleared by Resetdata.
        /// </summary>
        private Hashtable m_oalCustomColumns;
        /// <summary>
        /// Null until LoadXMLThread builds it or the caller passes it in; Resetdata clears it so a
        /// reload rebuilds it from the quote.
        /// </summary>
        private AttributeDisplayData m_oAdd;
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        private bool m_GetAllAttributes;
        private Guid m_gWindowAndDoorConfiguratorID;

        private iGCol m_oLineNumberColumn;
        /// <summary>
        /// Set by settings, order and consistency edits, and read by SaveSettingsXML and the
        /// inconsistencies-only toggle.
        /// </summary>
        private bool m_SettingsDirty;
        /// <summary>
        /// Written by LoadXMLThread on the worker thread and read by Load afterwards.
        /// </summary>
        private Exception m_ThreadedException;
        // our settings file

        private AttributeDisplayConfig m_oSettings;

        // list of inconsisten columns
        private List<string> m_alInconsistentCols;

        /// <summary>
        /// Together with m_bFormLoading, this stops the checkbox handler from running while the
        /// constructor or Load sets controls.
        /// </summary>
        private bool m_bInitialized;
        private bool m_bApproveInconsistency;
        private bool m_bSharedAppFolderForTerminalServices;
        private bool m_bFormLoading;
        private string m_sUserName = "";

        /// <summary>
        /// Grid column indexes assigned by LoadColumns according to where the room column goes.
        /// </summary>
        private int m_iDescriptionColIndex;
        private int m_iRoomColIndex;
        private int m_iUnitTypeColIndex;
        private bool ProcessPreferences;

        // SignOff
        private bool m_bSignOffMode;
        private bool m_bLimitationsExist;
        private bool m_bUseCancelButton;
        private string m_sDisclaimer;

        /// <summary>
        /// Holds a grid data-row index after a click, and briefly a line-item-master index during
        /// SetLineItem; -1 means no master matched.
        /// </summary>
        private int m_iAttributeDisplayRowIndex;
        private bool m_bAllowEditLineItem;
        /// <summary>
        /// Row heights in row order, followed by the header height as the last entry.
        /// </summary>
        private List<int> m_oHeightList;
        private LaunchConfigurator m_oLaunchDelegate;
        /// <summary>
        /// Must be set before the form loads, because Load calls ShowOrHideEditPanel with it.
        /// </summary>
        public bool AllowEditLineItem
        {
            get { return m_bAllowEditLineItem; }
            set { m_bAllowEditLineItem = value; }
        }
        /// <summary>
        /// Clears the data, both grids and the column map so Load can rebuild them, and in sign-off
        /// mode adds the frozen sign-off row back. Exceptions are ignored.
        /// </summary>
        private void Resetdata()
        {
            try
            {
                m_oAdd = null;
                iGridAttributes.Rows.RemoveRange(0, iGridAttributes.Rows.Count);
                iGridAttributes.Cols.RemoveRange(0, iGridAttributes.Cols.Count);

                m_oalCustomColumns.Clear();

                iGridSettings.Rows.RemoveRange(0, iGridSettings.Rows.Count);
                // add signoff row for SignOffMode

                if (m_bSignOffMode)
                {
                    iGridAttributes.Rows.Add(); // add signoff row

                    m_oCheckBoxStyle = new iGCellStyle();
                    m_oCheckBoxStyle.Type = iGCellType.CheckBox;
                    m_oCheckBoxStyle.ImageAlign = iGContentAlignment.MiddleCenter;
                    m_oCheckBoxStyle.TextAlign = iGContentAlignment.MiddleCenter;
                    m_oCheckBoxStyle.SingleClickEdit = iGBool.False;
                    iGridAttributes.FrozenArea.RowCount = 1;
                }

            }
            catch
            {

            }

        }
        /// <summary>
        /// SetLineItem
        /// </summary>
        private void SetLineItem()
        {
            // Replaces the grid row index with the index of the matching LineItemMaster in the
            // quote, or -1. The row's Tag holds its AttributeDisplayRow, and the search stops at
            // the first match.
            if (m_iAttributeDisplayRowIndex < 0)
                return;

            if (m_bSignOffMode)
            {
                m_iAttributeDisplayRowIndex++;
            }

            AttributeDisplayRow AttrRow = (AttributeDisplayRow)iGridAttributes.Rows[m_iAttributeDisplayRowIndex].Tag;

            m_iAttributeDisplayRowIndex = -1;

            for (int i = 0; i < m_oQuote.LineItemMasterCount(); i++)
            {
                clsLineItemMaster LIM = m_oQuote.LineItemMasters[i];

                // Window-and-door masters whose first item is numbered 0: a top-level row matches
                // a value-add line number or the master's display number, and a deeper row matches
                // a nested item number.
                if (LIM.ConfiguratorID == m_gWindowAndDoorConfiguratorID && LIM.LineItems.Count > 0 && ((clsLineItem)LIM.LineItems[0]).Number == 0)
                {
                    bool HasValuAddrow = false;
                    if (LIM.LineItems.Count > 0 && AttrRow.Level == 0)
                    {
                        HasValueAddRow(AttrRow, (clsLineItem)LIM.LineItems[0], LIM.NumberForDisplay, ref HasValuAddrow);
                    }

                    if (HasValuAddrow)
                    {
                        m_iAttributeDisplayRowIndex = i;
                    }
                    else if (AttrRow.Level == 0)
                    {
                        if (AttrRow.LineNumber == LIM.NumberForDisplay.ToString())
                        {
                            m_iAttributeDisplayRowIndex = i;
                        }
                    }
                    else
                    {
                        bool ExistsInLI = false;

                        RowExistsInLI(AttrRow, (clsLineItem)LIM.LineItems[0], ref ExistsInLI);

                        if (ExistsInLI)
                        {
                            m_iAttributeDisplayRowIndex = i;
                        }
                    }
                }
                else
                {

                    // Other masters match line numbers of the form master-item; for example master
                    // 3, item 2 matches "3-2".
                    foreach (clsLineItem li in LIM)
                    {
                        if (AttrRow.LineNumber == LIM.NumberForDisplay.ToString() + "-" + li.Number.ToString())
                        {
                            m_iAttributeDisplayRowIndex = i;
                            break;
                        }
                    }
                }

                if (m_iAttributeDisplayRowIndex > -1)
                    break;
            }
        }

        /// <summary>
        /// Depth-first over nested line items, comparing item numbers padded to three digits; for
        /// example item 7 matches "007".
        /// </summary>
        private void RowExistsInLI(AttributeDisplayRow AttrRow, clsLineItem LI, ref bool Exists)
        {
            if (Exists)
                return;

            foreach (clsLineItem l in LI.LineItems)
            {
                if (AttrRow.LineNumber == l.Number.ToString().PadLeft(3, '0'))
                {
                    Exists = true;
                    break;
                }
                else
                {
                    RowExistsInLI(AttrRow, l, ref Exists);

                    if (Exists)
                        break;
                }
            }
        }
        /// <summary>
        /// HasValueAddRow
        /// </summary>
        /// <param name="AttrRow"></param>
        /// <param name="lineItem"></param>
        /// <param name="LineNumber"></param>
        /// <param name="valueAddRowExists"></param>
        private void HasValueAddRow(AttributeDisplayRow AttrRow, clsLineItem lineItem, int LineNumber, ref bool valueAddRowExists)
        {
            // Only value-add items are compared, against "master-item", while every child is
            // searched recursively until one matches.
            if (lineItem.ConfiguratorType == ConfiguratorTypes.ValueAdd)
            {
                if (AttrRow.LineNumber == LineNumber.ToString() + "-" + lineItem.Number.ToString())
                {
                    valueAddRowExists = true;
                    return;
                }
            }

            foreach (clsLineItem li in lineItem.LineItems)
            {
                HasValueAddRow(AttrRow, li, LineNumber, ref valueAddRowExists);

                if (valueAddRowExists)
                    break;
            }
        }
        /// <summary>
        /// SaveHeightOfAttributeDisplayRows
        /// </summary>
        private void SaveHeightOfAttributeDisplayRows()
        {
            m_oHeightList = new List<int>();
            for (int i = 0; i < iGridAttributes.Rows.Count; i++)
            {
                m_oHeightList.Add(iGridAttributes.Rows[i].Height);
            }
            m_oHeightList.Add(iGridAttributes.Header.Height);
        }
        /// <summary>
        /// ResetHeightOfAttribueDisplayRows
        /// </summary>
        private void ResetHeightOfAttribueDisplayRows()
        {
            // If the reload changed the row count, the current heights are captured first, which
            // makes the restore a no-op; for example 10 rows plus the header give 11 entries.
            if (iGridAttributes.Rows.Count + 1 != m_oHeightList.Count)
            {
                SaveHeightOfAttributeDisplayRows();
            }

            for (int i = 0; i < m_oHeightList.Count - 1; i++)
            {
                iGridAttributes.Rows[i].Height = m_oHeightList[i];
            }

            iGridAttributes.Header.Height = m_oHeightList[m_oHeightList.Count - 1];
        }
        /// <summary>
        /// ReadOnlyRows
        /// </summary>
        private void ReadOnlyRows()
        {
            // Row 0 is skipped; its cells are set up in LoadColumns.
            if (m_bSignOffMode)
            {
                for (int i = 1; i < iGridAttributes.Rows.Count; i++)
                {
                    iGridAttributes.Rows[i].CellStyle.ReadOnly = iGBool.False;
                }
            }

        }
        /// <summary>
        /// The edit panel and the hand cursor appear only when there are rows, editing is allowed
        /// and at least one column is visible.
        /// </summary>
        private void ShowOrHideEditPanel()
        {
            bool bEditLineItem = false;
            if (iGridAttributes.Rows.Count > 0 && AllowEditLineItem)
            {
                foreach (iGCol Col in iGridAttributes.Cols)
                {
                    if (Col.Visible)
                    {
                        bEditLineItem = true;
                        break;
                    }
                }
            }

            if (bEditLineItem)
            {
                iGridAttributes.Cursor = Cursors.Hand;
                pnlEdit.Visible = true;
            }
            else
            {
                iGridAttributes.Cursor = Cursors.Default;
                pnlEdit.Visible = false;
            }
        }

    }
}
