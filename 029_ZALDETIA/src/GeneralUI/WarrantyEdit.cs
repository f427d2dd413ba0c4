/*
 * Shows the stored warranties in a list box, shows the selected warranty's name, code, all-clients
 * flag and length rows, and lets the user create, edit and delete warranties and their lengths
 * through the data access object. Selecting a list item runs LoadWarrantyData, which resets the
 * change tracking and fills the details and the grid. New and Edit switch the form into editing
 * through UpdateUI. Grid edits record row IDs in m_lDirtyLengths, and removed rows record IDs in
 * m_lDeletedLengths. Save validates the details, writes the warranty, deletes the removed lengths,
 * writes the changed rows, then reloads the list. m_bLoading makes the grid handlers ignore
 * programmatic changes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.GeneralUI
{
    public partial class WarrantyEdit : Form
    {
        /// <summary>
        /// Created in the constructor after InitializeComponent rather than in the designer code.
        /// </summary>
        private HelpProvider hpHelpProvider;

        // Help Provider information, if needed.
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Warranty_Setup_Form.htm";

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Every read, update and delete on this form goes through this object, taken from the
        /// application object.
        /// </summary>
        private ARemoteDataAccessSQL m_oRDASQL;
        /// <summary>
        /// Warranty shown in the detail fields. It is set from the list selection, replaced by an
        /// empty Warranty on New, and null when nothing is selected. Its ID decides which warranty
        /// is reselected after Save or Cancel.
        /// </summary>
        private Warranty m_oSelectedWarranty;
        /// <summary>
        /// Read by UpdateUI, by the delete-length gating and by Cancel, which uses New to know that
        /// the last list item has not been saved.
        /// </summary>
        private EditMode m_eEditMode;
        /// <summary>
        /// String form of a grid cell's value when editing begins; CellEndEdit compares it with the
        /// value after editing.
        /// </summary>
        private string m_sValueBeforeEdit;
        /// <summary>
        /// True while UpdateUI or LoadWarrantyData runs, so the grid handlers return early instead
        /// of reacting to rows being filled.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// IDs of length rows changed since the last load. New rows have ID 0, so a single 0 marks
        /// every unsaved row. An ID can appear more than once, because the list is only queried
        /// with Contains.
        /// </summary>
        private List<int> m_lDirtyLengths;
        /// <summary>
        /// IDs of saved lengths removed from the grid. SaveWarrantyDetails deletes them in the
        /// database.
        /// </summary>
        private List<int> m_lDeletedLengths;
        /// <summary>
        /// Lengths fetched for the selected warranty. The grid is rebuilt from this cached list,
        /// without refetching, each time the show-expired box changes.
        /// </summary>
        private WarrantyLengthList m_lWarrantyLengths;

        /// <summary>
        /// None is read-only browsing. New and Edit both unlock editing, and New also means the
        /// last list item is unsaved.
        /// </summary>
        private enum EditMode { None, New, Edit }

        /// <summary>
        /// The tracking lists are created before InitializeComponent, because the designer code
        /// wires up handlers that use them.
        /// </summary>
        public WarrantyEdit(clsApplicationObject AppObject)
        {
            m_oAppObject = AppObject;
            m_oRDASQL = AppObject.RemoteDataAccessSQL;

            m_lDirtyLengths = new List<int>();
            m_lDeletedLengths = new List<int>();
            m_lWarrantyLengths = new WarrantyLengthList();
            m_sValueBeforeEdit = string.Empty;

            InitializeComponent();

            // Initialize the help provider.
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            // Pressing F1 or the help button opens HELP_FILE_TOPIC inside HELP_FILE_NAME, shown as
            // a topic.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #region Events

        /// <summary>
        /// ID 0 only matches a listed warranty that has ID 0. Otherwise the fallback in
        /// LoadWarranties selects the first entry.
        /// </summary>
        private void WarrantyEdit_Load(object sender, EventArgs e)
        {
            dgvLengths.AlternatingRowsDefaultCellStyle.BackColor = m_oAppObject.AppConfig.AlternateRowColor;
            UpdateUI(EditMode.None);
            LoadWarranties(0);
        }

        #region List Events

        /// <summary>
        /// Begins a new warranty by adding a new empty warranty to the list box.
        /// </summary>
        private void tsmiNew_Click(object sender, EventArgs e)
        {
            // Initialize a new empty warranty and select it in the list box.
            m_oSelectedWarranty = new Warranty();
            // Selecting the new item raises SelectedValueChanged. That runs LoadWarrantyData on
            // the empty warranty, which clears the fields and the grid.
            lvwWarranties.Items.Add(m_oSelectedWarranty);
            lvwWarranties.SelectedItem = m_oSelectedWarranty;
            // Called after the selection, so the list box is disabled only once the new item is
            // the selected one.
            UpdateUI(EditMode.New);
        }

        private void tsmiEdit_Click(object sender, EventArgs e)
        {
            // Only unlocks the controls. The details already on screen are the ones being edited.
            UpdateUI(EditMode.Edit);
        }

        private void tsmiCancel_Click(object sender, EventArgs e)
        {
            // If the user selected 'New' - remove the new warranty (always the last) from the list box.
            if (m_eEditMode == EditMode.New)
            {
                // The list box is disabled while editing, so the unsaved warranty added by New is
                // still the last item.
                lvwWarranties.Items.RemoveAt(lvwWarranties.Items.Count - 1);
                m_oSelectedWarranty = null;
            }

            UpdateUI(EditMode.None);
            // Rebuilding the list reselects a warranty and reloads its details, which discards
            // unsaved changes. An edited warranty is reselected by its ID, and a cancelled new one
            // falls back to the first entry.
            LoadWarranties(m_oSelectedWarranty == null ? 0 : m_oSelectedWarranty.ID);
        }

        /// <summary>
        /// Validates that all needed information is entered, and
        /// then saves it to the data base.
        /// </summary>
        private void tsmiSave_Click(object sender, EventArgs e)
        {
            // Save all entered information, and update the UI if and only if our attempt to save succeeded.
            if (SaveWarrantyDetails())
            {
                UpdateUI(EditMode.None);
                // After a save, the warranty's ID may be the one UpdateWarranty returned, so a
                // newly created warranty is reselected.
                LoadWarranties(m_oSelectedWarranty == null ? 0 : m_oSelectedWarranty.ID);
            }
        }

        private void lvwWarranties_SelectedValueChanged(object sender, EventArgs e)
        {
            // SelectedItem is null while LoadWarranties clears the list, and LoadWarrantyData then
            // empties the details.
            if (lvwWarranties.SelectedItem != null)
            {
                m_oSelectedWarranty = (Warranty)lvwWarranties.SelectedItem;
            }
            else
            {
                m_oSelectedWarranty = null;
            }
            LoadWarrantyData();
        }

        private void tsmiDeleteWarranty_Click(object sender, EventArgs e)
        {
            if (lvwWarranties.SelectedItem != null)
            {
                // The delete reaches the database at once, not at Save. The reload then selects
                // the first remaining warranty.
                m_oRDASQL.DeleteWarranty(((Warranty)lvwWarranties.SelectedItem).ID);
                LoadWarranties(0);
            }
        }

        #endregion

        #region Grid Events

        private void tsmiNewLength_Click(object sender, EventArgs e)
        {
            // A new row gets ID 0 and a null Tag, so SaveWarrantyDetails creates a new
            // WarrantyLength for it. Adding 0 to the dirty list means the row is validated even if
            // it is never typed in.
            int iRowIndex = dgvLengths.Rows.Add();
            dgvLengths.Rows[iRowIndex].Cells[colID.Index].Value = 0;
            m_lDirtyLengths.Add(0);
        }

        private void tsmiDeleteLength_Click(object sender, EventArgs e)
        {
            if (dgvLengths.SelectedRows.Count > 0)
            {
                // Only rows with a saved ID are queued for database deletion. A row with ID 0 is
                // only removed from the grid.
                int iLengthID = Convert.ToInt32(dgvLengths.SelectedRows[0].Cells[colID.Index].Value);
                if (iLengthID > 0)
                {
                    m_lDeletedLengths.Add(iLengthID);
                }
                dgvLengths.Rows.Remove(dgvLengths.SelectedRows[0]);
            }
            // Disabled again because the row that enabled it no longer exists.
            tsmiDeleteLength.Enabled = false;
        }

        #endregion

        #region Length Events

        /// <summary>
        /// Clicking any cell disables deleting. Only a row-header click can enable it again.
        /// </summary>
        private void dgvLengths_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (m_bLoading) { return; }
            // Row selection events are tied to row header selection because they vary with cell selection.
            tsmiDeleteLength.Enabled = false;
        }

        private void dgvLengths_RowHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (m_bLoading) { return; }
            // Deleting is allowed only in New or Edit mode and only for a row with a nonzero ID.
            tsmiDeleteLength.Enabled = m_eEditMode != EditMode.None && Convert.ToInt32(dgvLengths[colID.Index, e.RowIndex].Value) != 0;
        }

        private void dgvLengths_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (m_bLoading) { return; }
            // A null value is recorded as an empty string, so clearing a cell and filling an empty
            // cell both count as changes.
            m_sValueBeforeEdit = string.Empty;
            if (dgvLengths[e.ColumnIndex, e.RowIndex].Value != null)
            {
                m_sValueBeforeEdit = dgvLengths[e.ColumnIndex, e.RowIndex].Value.ToString();
            }
        }

        private void dgvLengths_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            if (m_bLoading) { return; }

            string sValueAfterEdit = string.Empty;
            if (dgvLengths[e.ColumnIndex, e.RowIndex].Value != null)
            {
                sValueAfterEdit = dgvLengths[e.ColumnIndex, e.RowIndex].Value.ToString();
            }

            // If we actually changed a value, add this warranty length
            // to our dirty list for saving later on.
            if (String.Compare(m_sValueBeforeEdit, sValueAfterEdit) != 0)
            {
                m_lDirtyLengths.Add(Convert.ToInt32(dgvLengths[colID.Index, e.RowIndex].Value));
            }
        }

        private void chkShowExpired_CheckedChanged(object sender, EventArgs e)
        {
            // Rows come from the cached m_lWarrantyLengths. The checkbox is disabled while
            // editing, so unsaved grid rows are not lost here.
            LoadWarrantyLengths();
        }

        /// <summary>
        /// This event fires just before any changes to the data grid cells.
        /// </summary>
        /// <remarks>
        /// This event handler updates the selected DateTime values in the CalendarCell  
        /// using the string typed into the CalendarEditor.  Once the value in the CalendarCell 
        /// has been updated, the value for things like e.FormattedValueType (typically a string value by default) 
        /// can be recast with the updated value for use with other event handlers like CellEndEdit.
        /// </remarks>
        private void dgvLengths_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Copies text typed into an empty calendar cell into the cell's Value as a DateTime,
            // so later handlers and the save see a date. Text that Convert.ToDateTime cannot parse
            // throws a FormatException.
            if (dgvLengths.CurrentCell.IsInEditMode == true)
            {
                // Cell types are compared by type name.
                if (dgvLengths.CurrentCell.GetType().Name == typeof(CalendarCell).Name 
                    && dgvLengths.CurrentCell.Value == null 
                    && e.FormattedValue != null)
                {
                    if (e.ColumnIndex == dgvLengths.Columns.IndexOf(colStartDate)
                        || e.ColumnIndex == dgvLengths.Columns.IndexOf(colStopDate))
                    {
                        dgvLengths.CurrentCell.Value = Convert.ToDateTime(e.FormattedValue);
                    }
                }
            }
        }

        #endregion

        #endregion

        #region Private Methods

        /// <summary>
        /// Clearing the list and then selecting an item each raise SelectedValueChanged, so the
        /// details always end up matching the final selection. Warranties flagged Deleted are
        /// skipped.
        /// </summary>
        private void LoadWarranties(int DefaultWarrantyID)
        {
            WarrantyList lWarranties = m_oRDASQL.GetAllWarranties();
            lvwWarranties.Items.Clear();

            foreach (Warranty w in lWarranties)
            {
                if (!w.Deleted)
                {
                    lvwWarranties.Items.Add(w);
                    if (w.ID == DefaultWarrantyID)
                    {
                        lvwWarranties.SelectedItem = w;
                    }
                }
            }

            // Fall back to the first warranty if the requested one was not found.
            if (lvwWarranties.SelectedItem == null && lvwWarranties.Items.Count > 0)
            {
                lvwWarranties.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// While editing, the list box and the show-expired box are disabled, so the selected
        /// warranty and the set of grid rows cannot change until Save or Cancel.
        /// </summary>
        private void UpdateUI(EditMode editMode)
        {
            m_bLoading = true;
            m_eEditMode = editMode;

            bool bEditing = (m_eEditMode == EditMode.New || m_eEditMode == EditMode.Edit);

            mnuDetails.Visible = bEditing;
            mnuLengths.Visible = bEditing;

            txtCode.ReadOnly = !bEditing;
            txtName.ReadOnly = !bEditing;
            chkAllClients.Enabled = bEditing;

            tsmiNew.Enabled = !bEditing;
            tsmiEdit.Enabled = !bEditing;
            tsmiDeleteWarranty.Enabled = !bEditing;
            tsmiSave.Enabled = bEditing;
            tsmiCancel.Enabled = bEditing;

            lvwWarranties.Enabled = !bEditing;
            dgvLengths.ReadOnly = !bEditing;
            chkShowExpired.Enabled = !bEditing;

            // Row locking is reapplied only when editing starts. In browse mode the whole grid is
            // already read-only through dgvLengths.ReadOnly.
            if (m_eEditMode != EditMode.None)
            {
                UpdateWarrantyLengthUI();
            }

            m_bLoading = false;
        }

        private void UpdateWarrantyLengthUI()
        {
            foreach (DataGridViewRow gvr in dgvLengths.Rows)
            {
                // A row whose status box is checked (Active) stays locked and grayed even while
                // editing. Only inactive rows can be changed.
                if (Convert.ToBoolean(gvr.Cells[colStatus.Index].Value) || m_eEditMode == EditMode.None)
                {
                    gvr.ReadOnly = true;
                    gvr.DefaultCellStyle.ForeColor = SystemColors.GrayText;
                }
                else
                {
                    gvr.ReadOnly = false;
                    gvr.DefaultCellStyle.ForeColor = SystemColors.ControlText;
                }
            }
        }

        private void LoadWarrantyData()
        {
            // Tracking is reset, so dirty or deleted IDs from the previously selected warranty
            // cannot be saved against this one.
            m_bLoading = true;
            m_lDirtyLengths.Clear();
            m_lDeletedLengths.Clear();
            m_lWarrantyLengths.Clear();
            m_sValueBeforeEdit = string.Empty;

            errorProviderWarranty.Clear();
            txtName.Clear();
            txtCode.Clear();
            chkAllClients.Checked = false;
            dgvLengths.Rows.Clear();

            if (m_oSelectedWarranty != null)
            {
                txtName.Text = m_oSelectedWarranty.Name;
                txtCode.Text = m_oSelectedWarranty.Code;
                chkAllClients.Checked = m_oSelectedWarranty.ForAllClients;

                // Load in each of the lengths for the warranty (may be none).
                if (m_oSelectedWarranty.ID > 0)
                {
                    m_lWarrantyLengths = m_oRDASQL.GetWarrantyLengthsForWarranty(m_oSelectedWarranty.ID);
                }
                LoadWarrantyLengths();
            }
            m_bLoading = false;
        }

        private void LoadWarrantyLengths()
        {
            dgvLengths.Rows.Clear();

            foreach (WarrantyLength wl in m_lWarrantyLengths)
            {
                if (!wl.Deleted)
                {
                    // Only load expired warranty lengths if the user wants to view them.
                    if (chkShowExpired.Checked || wl.StopDate >= DateTime.Today)
                    {
                        DataGridViewRow gvr = dgvLengths.Rows[dgvLengths.Rows.Add()];
                        gvr.Cells[colID.Index].Value = wl.ID;
                        // The length is stored as text, which is why validation parses it with
                        // int.TryParse.
                        gvr.Cells[colLength.Index].Value = wl.Length.ToString();
                        gvr.Cells[colStartDate.Index].Value = wl.StartDate;
                        gvr.Cells[colStopDate.Index].Value = wl.StopDate;
                        gvr.Cells[colStatus.Index].Value = (wl.Status == WarrantyStatus.Active);
                        // The Tag keeps the loaded WarrantyLength, so a save updates that object
                        // instead of creating a new one.
                        gvr.Tag = wl;
                    }
                }
            }
            UpdateWarrantyLengthUI();
        }

        private bool ValidateWarrantyDetails()
        {
            errorProviderWarranty.Clear();
            bool bInvalid = false;

            if (string.IsNullOrEmpty(txtName.Text))
            {
                bInvalid = true;
                errorProviderWarranty.SetError(txtName, "A name must be entered for the warranty.");
            }
            if (string.IsNullOrEmpty(txtCode.Text))
            {
                bInvalid = true;
                errorProviderWarranty.SetError(txtCode, "A code must be entered for the warranty.");
            }
            // Only rows whose ID is in the dirty list are checked. Because every new row has ID 0,
            // all new rows are checked together. Messages gather one per line with 1-based row
            // numbers and are shown on gbxLengths.
            if (m_lDirtyLengths.Count > 0)
            {
                string sErrorMessage = string.Empty;
                for (int current = 0; current < dgvLengths.Rows.Count; current++) // Using a standard for statement, so that we can use the index as our row number.
                {
                    // Go through each row that has been changed, and validate the data entered coming from a user.
                    DataGridViewRow gvr = dgvLengths.Rows[current];
                    if (m_lDirtyLengths.Contains(Convert.ToInt32(gvr.Cells[colID.Index].Value)))
                    {
                        if (gvr.Cells[colLength.Index].Value == null)
                        {
                            bInvalid = true;
                            if (sErrorMessage != string.Empty) { sErrorMessage += Environment.NewLine; }
                            sErrorMessage += "Please enter information for the warranty length in row " + (current + 1) + ".";
                        }
                        else
                        {
                            int iValue;
                            if (!int.TryParse(gvr.Cells[colLength.Index].Value.ToString(), out iValue))
                            {
                                bInvalid = true;
                                if (sErrorMessage != string.Empty) { sErrorMessage += Environment.NewLine; }
                                sErrorMessage += "Please enter a valid whole-numbered length in row " + (current + 1) + ".";
                            }
                            else
                            {
                                // Zero and negative lengths get the same message as text that is
                                // not a number.
                                if (iValue <= 0)
                                {
                                    bInvalid = true;
                                    if (sErrorMessage != string.Empty) { sErrorMessage += Environment.NewLine; }
                                    sErrorMessage += "Please enter a valid whole-numbered length in row " + (current + 1) + ".";
                                }
                            }
                        }

                        if (gvr.Cells[colStartDate.Index].Value == null 
                            || gvr.Cells[colStopDate.Index].Value == null)
                        {
                            bInvalid = true;
                            if (sErrorMessage != string.Empty) { sErrorMessage += Environment.NewLine; }
                            sErrorMessage += "A valid start and stop date are needed for the warranty length in row "
                                + (current + 1) + ".";
                        }
                        else if (Convert.ToDateTime(gvr.Cells[colStopDate.Index].Value)
                            <= Convert.ToDateTime(gvr.Cells[colStartDate.Index].Value))
                        {
                            bInvalid = true;
                            if (sErrorMessage != string.Empty) { sErrorMessage += Environment.NewLine; }
                            sErrorMessage += "The stop date in row " + (current + 1)
                                + " must be after the start date.";
                        }
                        else if (WarrantyDatesOverlap(current, Convert.ToDateTime(gvr.Cells[colStartDate.Index].Value)
                            , Convert.ToDateTime(gvr.Cells[colStopDate.Index].Value), ref sErrorMessage))
                        {
                            bInvalid = true;
                        }
                    }
                }
                if (bInvalid && sErrorMessage != string.Empty)
                {
                    errorProviderWarranty.SetError(gbxLengths, sErrorMessage);
                }
            }
            return !bInvalid;
        }

        /// <summary>
        /// Compares the given row with every other row in the grid that has both dates set,
        /// returning at the first overlap. Rows hidden by chkShowExpired are not compared. Shared
        /// end days count: 1/1–6/30 against 6/30–12/31 overlaps, because the start 6/30 falls
        /// within 1/1–6/30.
        /// </summary>
        private bool WarrantyDatesOverlap(int CurrentRowNumber, DateTime StartDate, DateTime StopDate, ref string ErrorMessage)
        {
            // Check the dates of the given row against every other row in the grid.
            foreach (DataGridViewRow gvr in dgvLengths.Rows)
            {
                if (gvr.Index != CurrentRowNumber 
                    && gvr.Cells[colStartDate.Index].Value != null
                    && gvr.Cells[colStopDate.Index].Value != null)
                {
                    DateTime dt1 = Convert.ToDateTime(gvr.Cells[colStartDate.Index].Value);
                    DateTime dt2 = Convert.ToDateTime(gvr.Cells[colStopDate.Index].Value);
                    // If the date ranges of the two rows share any day, display the error message.
                    if ((StartDate >= dt1 && StartDate <= dt2) || (StopDate >= dt1 && StopDate <= dt2)
                        || (StartDate <= dt1 && StopDate >= dt2))
                    {
                        if (ErrorMessage != string.Empty) { ErrorMessage += Environment.NewLine; }
                        ErrorMessage += "The start and stop dates in row " + (CurrentRowNumber + 1) + " (" +
                            StartDate.ToShortDateString() + " - " + StopDate.ToShortDateString() +
                            ") overlap with the dates in row " + (gvr.Index + 1) + " (" +
                            dt1.ToShortDateString() + " - " + dt2.ToShortDateString() + ").";
                        return true;
                    }
                }
            }
            return false;
        }

        private bool SaveWarrantyDetails()
        {
            // Move the focus away from the grid to make sure
            // that any information we were editing gets saved to cells first.
            gbxWarranties.Focus();
            if (ValidateWarrantyDetails())
            {
                // Save the Warranty first.
                bool bDirty = false;
                // The warranty is written only if one of its fields differs, and UpdateWarranty
                // returns the ID used for the lengths below.
                if (m_oSelectedWarranty == null) { m_oSelectedWarranty = new Warranty(); }

                if (m_oSelectedWarranty.Name != txtName.Text)
                {
                    m_oSelectedWarranty.Name = txtName.Text;
                    bDirty = true;
                }
                if (m_oSelectedWarranty.Code != txtCode.Text)
                {
                    m_oSelectedWarranty.Code = txtCode.Text;
                    bDirty = true;
                }
                if (m_oSelectedWarranty.ForAllClients != chkAllClients.Checked)
                {
                    m_oSelectedWarranty.ForAllClients = chkAllClients.Checked;
                    bDirty = true;
                }
                if (bDirty)
                {
                    m_oSelectedWarranty.ID = m_oRDASQL.UpdateWarranty(m_oSelectedWarranty);
                }

                // For every warranty length that we deleted, we need to delete it in the data base as well.
                foreach (int i in m_lDeletedLengths)
                {
                    m_oRDASQL.DeleteWarrantyLength(i);
                }

                // Go through all existing warranty lengths, creating or updating where necessary.
                if (m_lDirtyLengths.Count > 0)
                {
                    foreach (DataGridViewRow gvr in dgvLengths.Rows)
                    {
                        if (m_lDirtyLengths.Contains(Convert.ToInt32(gvr.Cells[colID.Index].Value)))
                        {
                            WarrantyLength wl = (WarrantyLength)gvr.Tag;
                            if (wl == null) { wl = new WarrantyLength(); }
                            // Every saved length takes the warranty's current ID. For example, a
                            // new warranty saved as ID 7 gives each new row WarrantyID 7.
                            wl.WarrantyID = m_oSelectedWarranty.ID;
                            // Validation has already confirmed this text parses as a positive
                            // whole number.
                            wl.Length = Convert.ToInt32(gvr.Cells[colLength.Index].Value);
                            wl.StartDate = Convert.ToDateTime(gvr.Cells[colStartDate.Index].Value);
                            wl.StopDate = Convert.ToDateTime(gvr.Cells[colStopDate.Index].Value);
                            bool bActive = Convert.ToBoolean(gvr.Cells[colStatus.Index].Value);
                            wl.Status = bActive ? WarrantyStatus.Active : WarrantyStatus.InActive;
                            // Only the WarrantyLength object receives the returned ID. The grid
                            // cell keeps its old value until the reload that follows a successful
                            // save.
                            wl.ID = m_oRDASQL.UpdateWarrantyLength(wl);
                        }
                    }
                }
                return true;
            }
            return false;
        }

        #endregion
    }
}
