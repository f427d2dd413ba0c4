/*
 * Lets a user browse, add, edit, copy and delete shipping calendars. Each calendar is a named set
 * of rows that pairs a manufacturing branch with completion, load and ship dates. The left grid
 * lists calendars from an ID-to-name dictionary loaded when the form loads. Selecting one loads
 * its rows through the remote data access object into an in-memory ShippingCalendar, which the
 * right-hand details grid mirrors. Grid edits, new rows, deleted rows and pasted rows are copied
 * into that object by a row GUID kept in a hidden column, and Save validates the object before
 * sending it back.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using System.Linq;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// Browse mode has the calendar list enabled and the details grid read-only, and edit mode
	/// reverses that; SetLeftControlsEnabledState switches between them. The details grid's
	/// ReadOnly flag is also the test for "editing in progress" used when the form closes.
	/// </summary>
	public class FormShippingCalenderGrid : Form
	{
        /// <summary>
        /// Set up in the constructor so that a help request on this form opens HELP_FILE_TOPIC
        /// inside HELP_FILE_NAME as a topic.
        /// </summary>
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";


        /// <summary>
        /// Maps each calendar's ID to its name. It fills the left grid, drives the case-insensitive
        /// duplicate-name check in save, and is changed only after a save or delete call returns
        /// true.
        /// </summary>
        private Dictionary<Guid, String> m_dShippingCalendars;
        /// <summary>
        /// Branch (ID, name) pairs sorted by name. They are the data source of the branch combo
        /// cells and the lookup that turns a row's branch ID into a name when rows are ordered for
        /// display.
        /// </summary>
        private List<Tuple<int, string>> _manufacturingBranches;
        /// <summary>
        /// True only after Edit; Add and Copy set it false, so save then checks the name against
        /// every calendar and adds the result as a new dictionary entry.
        /// </summary>
        private bool m_bEditMode;
        /// <summary>
        /// ID and name the calendar had when Edit was pressed. Save uses the ID as the dictionary
        /// key to update, and the name to skip the duplicate check when the name is unchanged apart
        /// from case.
        /// </summary>
        private Guid m_gEditID;
        private String m_sEditName;
        /// <summary>
        /// Supplies RemoteDataAccessSQL for every load and save; the constructor leaves it unset
        /// when given null.
        /// </summary>
        ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
        /// <summary>
        /// In-memory calendar shown in the details grid; the grid handlers keep its rows in step
        /// with the grid, and Save and Copy work on it. It stays null until a calendar is selected
        /// or added.
        /// </summary>
        private ShippingCalendar _selectedShippingCalendar;

        //shipping grids columns
        private const int CALENDAR_NAME_COL = 0;
        private const int CALENDAR_ID_COL = 1;

        //shipping calendars columns
        private const int MFR_BRANCH_COL = 0;
        /// <summary>
        /// The three date columns hold DateTime values; in the model DateTime.MinValue marks a
        /// blank date.
        /// </summary>
        private const int COMPLETION_DATE_COL = 1;
        private const int LOAD_DATE_COL = 2;
        private const int SHIP_DATE_COL = 3;
        /// <summary>
        /// Hidden column holding each row's ShippingCalendarRow GUID, which links a grid row to its
        /// model row; an empty cell marks a row that came from a paste. These indexes match the
        /// order in which the Load handler adds the columns.
        /// </summary>
        private const int SHIPPING_ROW_ID_COL = 4;

        /// <summary>
        /// Only sets up context help and stores the application object; all data is loaded by the
        /// Load handler.
        /// </summary>
        public FormShippingCalenderGrid(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
		{
			InitializeComponent();
            Icon = icon;

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            if (AppObject == null)
                return;

            oAppObject = AppObject;
		}

        /// <summary>
        /// Strips every character that is not an ASCII letter, digit or whitespace, so "Ship-A #1"
        /// becomes "ShipA 1", and copies the result into the calendar being edited. Because other
        /// handlers assign tbName.Text, this also runs for those programmatic changes.
        /// </summary>
        private void tbName_TextChanged(object sender, EventArgs e)
        {
            this.tbName.Text = Regex.Replace(this.tbName.Text, @"[^a-zA-Z0-9\s]", string.Empty);
            
            if (_selectedShippingCalendar != null)
            {
                _selectedShippingCalendar.SetName(tbName.Text);
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Clearing tbName before the new object is created means the name handler applies the
        /// empty name to the previously held calendar object, which the new empty calendar then
        /// replaces.
        /// </summary>
        private void tsbAddShippingCalendar_Click(object sender, EventArgs e)
        {
            m_bEditMode = false;
            tbName.Text = "";

            _selectedShippingCalendar = new ShippingCalendar();
            dgvShippingCalendarDetails.Rows.Clear();

            SetLeftControlsEnabledState(false);
            tbName.Focus();
        }

        /// <summary>
        /// Appends a blank grid row and a matching model row marked IsNew. Save treats -1 and
        /// DateTime.MinValue as blank markers: it drops rows that are wholly blank and rejects rows
        /// that are partly blank.
        /// </summary>
        private void tsbNewRow_Click(object sender, EventArgs e)
        {
            dgvShippingCalendarDetails.RowCount++;

            tsbDeleteRow.Enabled = true;
            tsbCopyRow.Enabled = true;
            tsbPaste.Enabled = true;

            var guid = Guid.NewGuid();
            // The ID is written before the model row is added. The CellValueChanged this raises is
            // for the hidden column, which matches no case in that handler, so its null lookup
            // result is never used.
            dgvShippingCalendarDetails.Rows[dgvShippingCalendarDetails.RowCount - 1].Cells[SHIPPING_ROW_ID_COL].Value = guid;

            var row = new ShippingCalendarRow(guid, -1, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue) {IsNew = true};
            _selectedShippingCalendar.ShippingCalendarRows.Add(row);
        }

        /// <summary>
        /// Reloads the selected calendar's rows from the data source instead of reusing the
        /// in-memory object, which is why Cancel calls this with null arguments to discard edits.
        /// With an empty list it disables the list-level buttons and clears the details grid.
        /// </summary>
        private void dgvShippingCalendarGrids_SelectionChanged(object sender, EventArgs e)
        {
            if (dgvShippingCalendarGrids.RowCount == 0)
            {
                tsbEditShippingCalendar.Enabled = false;
                tsbDeleteShippingCalendar.Enabled = false;
                tsbCopyCalendar.Enabled = false;
                dgvShippingCalendarDetails.Rows.Clear();
                return;
            }

            tsbEditShippingCalendar.Enabled = true;
            tsbDeleteShippingCalendar.Enabled = true;
            tsbCopyCalendar.Enabled = true;

            // SelectedRows can be empty while rows exist; the details grid is then left as it was.
            if (dgvShippingCalendarGrids.SelectedRows.Count != 0)
            {
                tbName.Text = dgvShippingCalendarGrids.SelectedRows[0].Cells[CALENDAR_NAME_COL].Value.ToString();
                _selectedShippingCalendar = oAppObject.RemoteDataAccessSQL.LoadShippingCalendarRowsByShippingCalendarID((Guid)dgvShippingCalendarGrids.SelectedRows[0].Cells[CALENDAR_ID_COL].Value);

                PopulateShippingCalendarDetailsGrid(_selectedShippingCalendar);
            }

            dgvShippingCalendarDetails.ClearSelection();
        }

        /// <summary>
        /// Rebuilds the details grid from the calendar and writes each model row's ID into the
        /// hidden column so later edits can find it. Every row's branch ID is expected to appear in
        /// _manufacturingBranches, which the Load handler fills.
        /// </summary>
        private void PopulateShippingCalendarDetailsGrid(ShippingCalendar calendar)
        {
            dgvShippingCalendarDetails.Rows.Clear();
            int i = 0;

            // A row for branch "East" lists before any "North" row whatever its dates; two "East"
            // rows then list with the earlier ship date first.
            var sortedRows = calendar.ShippingCalendarRows
                .OrderBy(x => _manufacturingBranches.Find(branch => branch.Item1 == x.ManufacturingBranchID).Item2)
                .ThenBy(x => x.ShipDate);

            foreach (var row in sortedRows)
            {
                // RowCount++ appends one empty row, so after the Clear above index i always
                // addresses the row just added.
                dgvShippingCalendarDetails.RowCount++;
                dgvShippingCalendarDetails.Rows[i].Cells[MFR_BRANCH_COL].Value = row.ManufacturingBranchID;
                dgvShippingCalendarDetails.Rows[i].Cells[COMPLETION_DATE_COL].Value = row.CompletionDate;
                dgvShippingCalendarDetails.Rows[i].Cells[LOAD_DATE_COL].Value = row.LoadDate;
                dgvShippingCalendarDetails.Rows[i].Cells[SHIP_DATE_COL].Value = row.ShipDate;
                dgvShippingCalendarDetails.Rows[i].Cells[SHIPPING_ROW_ID_COL].Value = row.ID;
                i++;
            }
        }

        /// <summary>
        /// Copies a committed cell value into the model row found through the hidden GUID, and sets
        /// WasAltered only when the value really differs from the one held.
        /// </summary>
        private void dgvShippingCalendarDetails_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex == -1)
                return;

            var row = dgvShippingCalendarDetails.Rows[e.RowIndex];
            // Rows without an ID, such as pasted rows before
            // CreateShippingCalendarRowsFromPastedData runs, skip the model update.
            if (row.Cells[SHIPPING_ROW_ID_COL].Value != null)
            {
                Guid shippingCalendarRowId = new Guid(row.Cells[SHIPPING_ROW_ID_COL].Value.ToString());
                ShippingCalendarRow currentRow = _selectedShippingCalendar.ShippingCalendarRows.FirstOrDefault(x => x.ID == shippingCalendarRowId);

                switch (e.ColumnIndex)
                {
                    case MFR_BRANCH_COL:
                        int newId = 0;
                        // A cleared branch cell, for instance one nulled by the DataError handler,
                        // leaves the model's branch ID unchanged.
                        if (row.Cells[MFR_BRANCH_COL].Value != null)
                        {
                            newId = (int)row.Cells[MFR_BRANCH_COL].Value;
                            if (currentRow.ManufacturingBranchID != newId)
                            {
                                currentRow.ManufacturingBranchID = newId;
                                currentRow.WasAltered = true;
                            }
                        }
                        break;
                    case COMPLETION_DATE_COL:
                        var newCompletionDate = (DateTime)row.Cells[COMPLETION_DATE_COL].Value;
                        if (currentRow.CompletionDate != newCompletionDate)
                        {
                            currentRow.CompletionDate = newCompletionDate;
                            currentRow.WasAltered = true;
                        }
                        break;
                    case LOAD_DATE_COL:
                        var newLoadDate = (DateTime)row.Cells[LOAD_DATE_COL].Value;
                        if (currentRow.LoadDate != newLoadDate)
                        {
                            currentRow.LoadDate = newLoadDate;
                            currentRow.WasAltered = true;
                        }
                        break;
                    case SHIP_DATE_COL:
                        DateTime newShipDate = (DateTime)row.Cells[SHIP_DATE_COL].Value;
                        if (currentRow.ShipDate != newShipDate)
                        {
                            currentRow.ShipDate = newShipDate;
                            currentRow.WasAltered = true;
                        }
                        break;
                }
            }

            // Any change repaints the whole row white, which removes the red marking Save puts on
            // a duplicate row once the user edits that row.
            if (e.RowIndex >= 0 && dgvShippingCalendarDetails[e.ColumnIndex, e.RowIndex] != null)
            {
                foreach (DataGridViewCell c in dgvShippingCalendarDetails.Rows[e.RowIndex].Cells)
                {
                    c.Style.BackColor = System.Drawing.Color.White;
                }
            }
        }

        /// <summary>
        /// Builds the details grid columns, loads branches and calendars, and enters browse mode.
        /// Branches must be loaded before any selection calls PopulateShippingCalendarDetailsGrid,
        /// because that method orders rows by branch name.
        /// </summary>
        private void FormShippingCalenderGrid_Load(object sender, EventArgs e)
        {
            this.dgvShippingCalendarGrids.RowsRemoved += new DataGridViewRowsRemovedEventHandler(dgvShippingCalendarGrids_RowsRemoved);

            //setup the  manufacturing company branches
            var fmtList = new DataGridViewComboBoxColumn();
            fmtList.FlatStyle = FlatStyle.Flat;

            Dictionary<int, String> dSimpleBranchesWithNames = oAppObject.RemoteDataAccessSQL.LoadAllManufacturingBranches();
            _manufacturingBranches = new List<Tuple<int, string>>();

            foreach (var branch in dSimpleBranchesWithNames)
            {
                _manufacturingBranches.Add(new Tuple<int, string>(branch.Key, branch.Value));
            }

            // Sorts by name with string.CompareTo, giving the order of the combo list entries.
            _manufacturingBranches.Sort((x, y) => x.Item2.CompareTo(y.Item2));

            // Combo cells display the branch name but store the integer ID, which CellValueChanged
            // and the paste handling cast to int.
            var cell = new DataGridViewComboBoxCellAllowDuplicateDisplay()
                           {
                               FlatStyle = FlatStyle.Flat,
                               DataSource = _manufacturingBranches,
                               DisplayMember = "Item2",
                               ValueMember = "Item1"
                           };
            fmtList.CellTemplate = cell;
            
            dgvShippingCalendarDetails.Columns.Add(fmtList);
            dgvShippingCalendarDetails.DataError += this.dgvShippingCalendarDetails_DataError;
            dgvShippingCalendarDetails.RowsAdded += this.dgvShippingCalendarDetails_RowsAdded;
            dgvShippingCalendarDetails.RowsRemoved += dgvShippingCalendarDetails_RowsRemoved;
            dgvShippingCalendarDetails.CellValueChanged += dgvShippingCalendarDetails_CellValueChanged;
            dgvShippingCalendarDetails.SelectionChanged += dgvShippingCalendarDetails_SelectionChanged;

            dgvShippingCalendarDetails.Columns.Add(new CalendarColumn());
            dgvShippingCalendarDetails.Columns.Add(new CalendarColumn());
            dgvShippingCalendarDetails.Columns.Add(new CalendarColumn());

            // Name the headers.
            dgvShippingCalendarDetails.Columns[0].HeaderText = CenterpointUIResources.Strings.MfrBranch;
            dgvShippingCalendarDetails.Columns[1].HeaderText = CenterpointUIResources.Strings.CompletionDate;
            dgvShippingCalendarDetails.Columns[2].HeaderText = CenterpointUIResources.Strings.LoadDate;
            dgvShippingCalendarDetails.Columns[3].HeaderText = CenterpointUIResources.Strings.ShipDate;

            // Automatic sorting on columns 0 to 3 goes through
            // dgvShippingCalendarDetails_SortCompare.
            for (int i = 0; i <= 3; i++)
            {
                dgvShippingCalendarDetails.Columns[i].SortMode = DataGridViewColumnSortMode.Automatic;
            }

            //This is a readonly hidden Column to store the ShippingCalendarRow id.
            var col = new DataGridViewTextBoxColumn()                           
                          {                                                   
                              ReadOnly = true, Visible = false                
                          };                                                  
            dgvShippingCalendarDetails.Columns.Add(col);

            this.m_dShippingCalendars = oAppObject.RemoteDataAccessSQL.LoadAllShippingCalendars();
            RefreshShippingCalendarGrid();

            this.SetLeftControlsEnabledState(true);

            // RefreshShippingCalendarGrid sorts the list by name, so row 0 is the alphabetically
            // first calendar; selecting it loads its details.
            if (dgvShippingCalendarGrids.Rows.Count > 0)
            {
                dgvShippingCalendarGrids.Rows[0].Selected = true;
            }
        }

        /// <summary>
        /// Leaves edit mode and reloads the selected calendar from the data source, so unsaved cell
        /// changes, added rows and any new or copied calendar are dropped.
        /// </summary>
        private void tsbCancel_Click(object sender, EventArgs e)
        {
            SetLeftControlsEnabledState(true);
            dgvShippingCalendarGrids_SelectionChanged(null, null);
        }

        /// <summary>
        /// The calendar already loaded by the selection handler becomes the edit target; only its
        /// ID and original name are recorded here.
        /// </summary>
        private void tsbEditShippingCalendar_Click(object sender, EventArgs e)
        {
            m_bEditMode = true;
            m_gEditID = (Guid)dgvShippingCalendarGrids.SelectedRows[0].Cells[CALENDAR_ID_COL].Value;
            m_sEditName = (string)this.dgvShippingCalendarGrids.SelectedRows[0].Cells[CALENDAR_NAME_COL].Value;
            this.SetLeftControlsEnabledState(false);
            tbName.Focus();
        }

        /// <summary>
        /// Asks for confirmation, then loads the calendar afresh, marks it deleted and passes it to
        /// the same SaveShippingCalendar call used for edits. The dictionary entry is removed only
        /// if that call returns true; the list is refreshed either way.
        /// </summary>
        private void tsbDeleteShippingCalendar_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(
                        string.Format(CenterpointUIResources.Strings.AreYouSureYouWantToDeleteShippingCalendarGrid, tbName.Text),
                        CenterpointUIResources.Strings.ShippingCalendarGrids,
                        MessageBoxButtons.YesNo,
                        MessageBoxIcon.Exclamation) == System.Windows.Forms.DialogResult.Yes)
            {
                Guid calendarId = (Guid)dgvShippingCalendarGrids.SelectedRows[0].Cells[CALENDAR_ID_COL].Value;
                var index = dgvShippingCalendarGrids.SelectedRows[0].Index;

                var deleted = oAppObject.RemoteDataAccessSQL.LoadShippingCalendarRowsByShippingCalendarID(calendarId);
                deleted.SetName(m_dShippingCalendars[calendarId]);
                deleted.Delete();

                ShippingCalendar.GetXMLSerializationForMultiple(new List<ShippingCalendar> { deleted });
                if (oAppObject.RemoteDataAccessSQL.SaveShippingCalendar(deleted))
                {
                    m_dShippingCalendars.Remove(calendarId);
                }
                else
                {
                    MessageBox.Show(
                        CenterpointUIResources.Strings.ErrorDeletingShippingCalendar,
                        CenterpointUIResources.Strings.ShippingCalendarGrids,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error);
                }

                RefreshShippingCalendarGrid();

                //this will put the cursor back where it should be
                if (dgvShippingCalendarGrids.Rows.Count > index)
                {
                    dgvShippingCalendarGrids.Rows[index].Selected = true;
                }
                else
                {
                    if (dgvShippingCalendarGrids.Rows.Count > 0)
                    {
                        dgvShippingCalendarGrids.Rows[dgvShippingCalendarGrids.Rows.Count - 1].Selected = true;
                    }
                }
            }
        }

        /// <summary>
        /// Turns the selected calendar into an unsaved copy in edit mode, which save then treats as
        /// a new calendar.
        /// </summary>
        private void tsbCopyCalendar_Click(object sender, System.EventArgs e)
        {
            m_bEditMode = false;
            
            // Names longer than 42 characters are cleared rather than prefixed; otherwise "Summer"
            // becomes the CopyOf resource text followed by "Summer". Each assignment runs
            // tbName_TextChanged, which filters the text and renames the source calendar object
            // before CreateCopy replaces it.
            if (tbName.Text.Length > 42)
            {
                tbName.Text = "";
            }
            else
            {
                tbName.Text = CenterpointUIResources.Strings.CopyOf + tbName.Text;
            }


            _selectedShippingCalendar = _selectedShippingCalendar.CreateCopy(tbName.Text);
            PopulateShippingCalendarDetailsGrid(_selectedShippingCalendar);

            SetLeftControlsEnabledState(false);
        }

        /// <summary>
        /// With no full row selected, the row of the first selected cell is selected instead; with
        /// nothing selected at all nothing happens.
        /// </summary>
        private void tsbDeleteRow_Click(object sender, EventArgs e)
        {
            if (dgvShippingCalendarDetails.SelectedRows.Count == 0)
            {
                if (dgvShippingCalendarDetails.SelectedCells.Count != 0)
                {
                    dgvShippingCalendarDetails.Rows[dgvShippingCalendarDetails.SelectedCells[0].RowIndex].Selected = true;
                }
                else
                {
                    return;
                }
            }

            var shippingCalendarRowId = (Guid)dgvShippingCalendarDetails.SelectedRows[0].Cells[SHIPPING_ROW_ID_COL].Value;
            var row = _selectedShippingCalendar.ShippingCalendarRows.FirstOrDefault(x => x.ID == shippingCalendarRowId);

            if (row != null)
            {
                // Rows never saved are removed from the model outright. Saved rows stay in the
                // model flagged WasDeleted, and Save's duplicate check skips them. In both cases
                // the grid row is removed.
                if (row.IsNew)
                {
                    _selectedShippingCalendar.ShippingCalendarRows.Remove(row);
                }
                else
                {
                    row.WasDeleted = true;
                }
            }

            dgvShippingCalendarDetails.Rows.Remove(dgvShippingCalendarDetails.SelectedRows[0]);
        }

        private void tsbCopyRow_Click(object sender, EventArgs e)
        {
            DataGridViewCopyPasteManager.CopySelectedToClipboard(dgvShippingCalendarDetails);
        }

        /// <summary>
        /// Both paste buttons call PasteClipboard and differ only in its second argument;
        /// afterwards, model rows are created for any grid rows that arrived without an ID.
        /// </summary>
        private void tsbPaste_Click(object sender, EventArgs e)
        {
            DataGridViewCopyPasteManager thePaster = new DataGridViewCopyPasteManager();
            thePaster.PasteClipboard(dgvShippingCalendarDetails, false);
            this.CreateShippingCalendarRowsFromPastedData();
        }

        private void tsbInsertCopiedRows_Click(object sender, EventArgs e)
        {
            DataGridViewCopyPasteManager thePaster = new DataGridViewCopyPasteManager();
            thePaster.PasteClipboard(dgvShippingCalendarDetails, true);
            this.CreateShippingCalendarRowsFromPastedData();
        }

        /// <summary>
        /// Any grid row whose hidden ID cell is empty is treated as pasted and gets a new GUID and
        /// a model row marked IsNew. Rows that already have an ID are left alone, so running this
        /// twice adds no row twice.
        /// </summary>
        private void CreateShippingCalendarRowsFromPastedData()
        {
            foreach (DataGridViewRow row in (System.Collections.IEnumerable)dgvShippingCalendarDetails.Rows)
            {
                if (row.Cells[SHIPPING_ROW_ID_COL].Value == null)
                {
                    var guid = Guid.NewGuid();
                    row.Cells[SHIPPING_ROW_ID_COL].Value = guid;

                    var manufacturingBranchID = -1;
                    // A missing branch becomes -1, the same blank marker tsbNewRow uses.
                    if (row.Cells[MFR_BRANCH_COL].Value != null)
                    {
                        manufacturingBranchID = (int)row.Cells[MFR_BRANCH_COL].Value;
                    }

                    // An empty date cell becomes DateTime.MinValue, the blank marker. Other pasted
                    // date cells must hold DateTime values.
                    var compDate = row.Cells[COMPLETION_DATE_COL].Value == null ? DateTime.MinValue : (DateTime)row.Cells[COMPLETION_DATE_COL].Value;
                    var loadDate = row.Cells[LOAD_DATE_COL].Value == null ? DateTime.MinValue : (DateTime)row.Cells[LOAD_DATE_COL].Value;
                    var shipDate = row.Cells[SHIP_DATE_COL].Value == null ? DateTime.MinValue : (DateTime)row.Cells[SHIP_DATE_COL].Value;

                    var newRow = new ShippingCalendarRow(guid, manufacturingBranchID, compDate, loadDate, shipDate);
                    newRow.IsNew = true;
                    _selectedShippingCalendar.ShippingCalendarRows.Add(newRow);
                }
            }
        }

        private void dgvShippingCalendarDetails_RowsAdded(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Runs on every removal, including the Rows.Clear in RefreshShippingCalendarGrid. When the
        /// list becomes empty it also blanks tbName, which is why the save handler copies the name
        /// into a local before refreshing.
        /// </summary>
        private void dgvShippingCalendarGrids_RowsRemoved(object sender, EventArgs e)
        {
            if (dgvShippingCalendarGrids.RowCount == 0)
            {
                dgvShippingCalendarDetails.Rows.Clear();
                tbName.Text = "";
                tsbEditShippingCalendar.Enabled = false;
                tsbDeleteShippingCalendar.Enabled = false;
                tsbCopyCalendar.Enabled = false;
            }
        }

        /// <summary>
        /// Row-level buttons turn off once the last details row is removed while the grid is
        /// enabled.
        /// </summary>
        private void dgvShippingCalendarDetails_RowsRemoved(object sender, EventArgs e)
        {
            if (dgvShippingCalendarDetails.Enabled && dgvShippingCalendarDetails.RowCount == 0)
            {
                tsbCopyRow.Enabled = false;
                tsbDeleteRow.Enabled = false;
                tsbPaste.Enabled = false;
            }
        }

        /// <summary>
        /// Row buttons follow whether any details cell is selected; SetLeftControlsEnabledState
        /// turns them off at each mode switch.
        /// </summary>
        private void dgvShippingCalendarDetails_SelectionChanged(object sender, EventArgs e)
        {
            if (dgvShippingCalendarDetails.SelectedCells.Count == 0)
            {
                tsbDeleteRow.Enabled = false;
                tsbCopyRow.Enabled = false;
                tsbPaste.Enabled = false;
                return;
            }

            tsbDeleteRow.Enabled = true;
            tsbCopyRow.Enabled = true;
            tsbPaste.Enabled = true;
        }

        /// <summary>
        /// A branch value missing from the combo list is cleared to null instead of left invalid.
        /// The test is an exact match on the exception message text, and other data errors get no
        /// action here.
        /// </summary>
        private void dgvShippingCalendarDetails_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (e.Exception.Message == "DataGridViewComboBoxCell value is not valid.")
            {
                this.dgvShippingCalendarDetails.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = null;
            }
        }

			/// <summary>
			/// Validates and saves the calendar; when FormClosing calls it with its
			/// FormClosingEventArgs, each rejection also cancels the close. The checks run in this
			/// order: name not blank, name unique, no partly blank rows, no duplicate rows, valid
			/// dates in each row, and then the save call.
			/// </summary>
			private void tsbSave_Click(object sender, EventArgs e)
			{
			    // Commits a cell still being edited so its value reaches the model through
			    // CellValueChanged before the checks run.
			    if (dgvShippingCalendarDetails.IsCurrentCellDirty)
			    {
			        dgvShippingCalendarDetails.CommitEdit(DataGridViewDataErrorContexts.Commit);
			    }

			    if (tbName.Text == "")
			    {
			        MessageBox.Show(CenterpointUIResources.Strings.TheNameFieldMustNotBeBlank, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			        // Button clicks pass a plain EventArgs; only the call from FormClosing passes
			        // FormClosingEventArgs, so only that call can cancel anything.
			        if ( e.GetType() == typeof(FormClosingEventArgs))
                    {
                        ((FormClosingEventArgs)((object)e)).Cancel = true;
			        }

											return;
			    }

			    // Editing "Plant A" and saving it as "plant a" skips this check, while renaming it
			    // to "Summer" when "summer" exists is rejected. New and copied calendars are
			    // always checked.
			    if (!m_bEditMode || tbName.Text.ToLower() != m_sEditName.ToLower())
			    {
			        var dExistingNames = new List<string>();
			        foreach (string sExistingName in m_dShippingCalendars.Values)
			        {
			            dExistingNames.Add(sExistingName.ToLower());
			        }

			        if (dExistingNames.Contains(tbName.Text.ToLower()))
			        {
			            MessageBox.Show(CenterpointUIResources.Strings.AShippingCalendarWithThatNameAlreadyExistsPleaseCorrectBeforeSaving, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			            if (e.GetType() == typeof (FormClosingEventArgs))
			            {
			                ((FormClosingEventArgs) ((object) e)).Cancel = true;
			            }

											return;
			        }
			    }

			    var rowIdSet = new List<int>();
			    // Rows holding all four blank markers are removed before validation and kept in
			    // this list. Every failure path adds them back, so the model keeps its rows,
			    // although those rows then sit at the end of the list.
			    var deleted = _selectedShippingCalendar.ShippingCalendarRows.Where(x => x.ManufacturingBranchID == -1
			                                                                            && x.CompletionDate == DateTime.MinValue
			                                                                            && x.LoadDate == DateTime.MinValue
			                                                                            && x.ShipDate == DateTime.MinValue).ToList();

			    foreach (var deletedRow in deleted)
			    {
			        _selectedShippingCalendar.ShippingCalendarRows.Remove(deletedRow);
			    }

			    // A row with any single field still blank, such as a branch chosen but no load
			    // date, stops the save.
			    if (_selectedShippingCalendar.ShippingCalendarRows.Any(x => x.ManufacturingBranchID == -1
					                                                        || x.CompletionDate == DateTime.MinValue
					                                                        || x.LoadDate == DateTime.MinValue
					                                                        || x.ShipDate == DateTime.MinValue))
			    {
			        MessageBox.Show(CenterpointUIResources.Strings.TheShippingCalendarGridContainsEmptyValuesPleaseCorrectBeforeSaving, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			        if (e.GetType() == typeof (FormClosingEventArgs))
			        {
			            ((FormClosingEventArgs) ((object) e)).Cancel = true;
			        }

			        _selectedShippingCalendar.ShippingCalendarRows.AddRange(deleted);
									return;
			    }

			    // Duplicates are found by GetHashCode, so which fields count as equal depends on
			    // ShippingCalendarRow's hash; rows flagged WasDeleted are skipped. Only the second
			    // row of a matching pair is selected and painted red.
			    foreach (var currentRow in _selectedShippingCalendar.ShippingCalendarRows)
			    {
			        if (!currentRow.WasDeleted)
			        {
			            var rowHash = currentRow.GetHashCode();
			            if (rowIdSet.Contains(rowHash))
			            {
			                // Finds the grid row by its hidden GUID; First expects every model row
			                // that reaches this point to have a grid row.
			                var duplicate =
			                    dgvShippingCalendarDetails.Rows.Cast<DataGridViewRow>()
			                                              .Where(row => (Guid) (row.Cells[SHIPPING_ROW_ID_COL].Value) == currentRow.ID)
			                                              .First();

			                dgvShippingCalendarDetails.Rows[duplicate.Index].Selected = true;
			                foreach (DataGridViewCell cell in duplicate.Cells)
			                {
			                    cell.Style.BackColor = System.Drawing.Color.Red;
			                }

			                MessageBox.Show(CenterpointUIResources.Strings.TheShippingCalendarGridContainsDuplicateValuesPleaseCorrectBeforeSaving, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			                if (e.GetType() == typeof (FormClosingEventArgs))
			                {
			                    ((FormClosingEventArgs) ((object) e)).Cancel = true;
			                }

			                _selectedShippingCalendar.ShippingCalendarRows.AddRange(deleted);
											return;
			            }
			            rowIdSet.Add(rowHash);
			        }
			    }

			    foreach (var row in _selectedShippingCalendar.ShippingCalendarRows)
			    {
			        // HasValidDates returns an error text, with null or empty meaning the row
			        // passes; only the first failing row's text is shown.
			        var validateMsg = row.HasValidDates();
			        if (!string.IsNullOrEmpty(validateMsg))
			        {
			            MessageBox.Show(validateMsg, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Error);
			            if (e.GetType() == typeof(FormClosingEventArgs))
			            {
			                ((FormClosingEventArgs)((object)e)).Cancel = true;
			            }

			            _selectedShippingCalendar.ShippingCalendarRows.AddRange(deleted);
											return;
			        }
			    }

			    // In edit mode the dictionary entry to update is the one recorded when Edit was
			    // pressed, not the calendar object's ID.
			    var currGuidId = m_bEditMode ? m_gEditID : Guid.Empty;
			    _selectedShippingCalendar.SetName(tbName.Text);
			    // Copied before RefreshShippingCalendarGrid, whose Rows.Clear can blank tbName
			    // through the RowsRemoved handler.
			    string calendarName = tbName.Text;
			    if (oAppObject.RemoteDataAccessSQL.SaveShippingCalendar(_selectedShippingCalendar))
			    {
			        if (m_bEditMode)
			        {
			            m_dShippingCalendars[currGuidId] = _selectedShippingCalendar.Name;
			        }
			        else
			        {
			            m_dShippingCalendars.Add(_selectedShippingCalendar.ID, _selectedShippingCalendar.Name);
			        }

			        RefreshShippingCalendarGrid();
			        SetLeftControlsEnabledState(true);

			        // Selects the saved calendar by an exact name match; the resulting selection
			        // change reloads its rows from the data source.
			        for (int i = 0; i < dgvShippingCalendarGrids.Rows.Count; i++)
			        {
			            if ((string) (dgvShippingCalendarGrids.Rows[i].Cells[CALENDAR_NAME_COL].Value) == calendarName)
			            {
			                dgvShippingCalendarGrids.Rows[i].Selected = true;
											return;
			            }
		            }
			    }
			    else
			    {
			        // On failure the form stays in edit mode with the blank rows restored, so the
			        // user can retry or cancel.
			        MessageBox.Show(CenterpointUIResources.Strings.ErrorSavingShippingCalendar, CenterpointUIResources.Strings.ShippingCalendarGrids, MessageBoxButtons.OK, MessageBoxIcon.Hand);
			        if (e.GetType() == typeof (FormClosingEventArgs))
			        {
			            ((FormClosingEventArgs) ((object) e)).Cancel = true;
			        }

			        _selectedShippingCalendar.ShippingCalendarRows.AddRange(deleted);
			    }
			}

        /// <summary>
        /// Rebuilds the calendar list from m_dShippingCalendars and sorts it by name. It also
        /// re-sorts the details grid by ship date, which goes through the custom SortCompare.
        /// </summary>
        private void RefreshShippingCalendarGrid()
        {
            dgvShippingCalendarGrids.Rows.Clear();
            
            foreach (KeyValuePair<Guid, string> calendar in m_dShippingCalendars)
            {
                dgvShippingCalendarGrids.Rows.Add(new object[] { calendar.Value, calendar.Key });
            }

            this.dgvShippingCalendarDetails.Sort(this.dgvShippingCalendarDetails.Columns[3], ListSortDirection.Ascending);
            this.dgvShippingCalendarGrids.Sort(this.dgvShippingCalendarGrids.Columns[0], ListSortDirection.Ascending);
        }

        /// <summary>
        /// True selects browse mode: the list side is enabled, with Edit, Delete and Copy enabled
        /// only when calendars exist, and the details grid is read-only. False selects edit mode
        /// and reverses this. Row-level buttons are switched off in both cases; the details
        /// selection handler turns them back on.
        /// </summary>
        private void SetLeftControlsEnabledState(bool Enabled)
        {
            tsbAddShippingCalendar.Enabled = Enabled;
            tsbEditShippingCalendar.Enabled = Enabled && dgvShippingCalendarGrids.RowCount > 0;
            tsbDeleteShippingCalendar.Enabled = Enabled && dgvShippingCalendarGrids.RowCount > 0;
            tsbCopyCalendar.Enabled = Enabled && dgvShippingCalendarGrids.RowCount > 0;

            tsShippingCalendar.Enabled = Enabled;
            dgvShippingCalendarGrids.Enabled = Enabled;

            tsbNewRow.Enabled = !Enabled;
            tsbDeleteRow.Enabled = false;
            tsbPaste.Enabled = false;
            tsbCopyRow.Enabled = false;
            tsbSave.Enabled = !Enabled;
            tsbInsertCopiedRows.Enabled = !Enabled;
            tsbCancel.Enabled = !Enabled;
            tsAddEditCalendar.Enabled = !Enabled;
            tbName.Enabled = !Enabled;
            dgvShippingCalendarDetails.ReadOnly = Enabled;
        }


        #region Sorting
        /// <summary>
        /// Prompts only while the details grid is writable, that is, in edit mode. Yes runs the
        /// save handler with this event's arguments, so a failed check cancels the close; No closes
        /// without saving; Cancel keeps the form open. btnClose reaches here through Close.
        /// </summary>
        private void FormShippingCalenderGrid_FormClosing(object sender, FormClosingEventArgs e)
        {
            var currentState = dgvShippingCalendarDetails.ReadOnly;
            if (!currentState)                                                     //read only is false aka can read/write.
            {
                var promptToSave = MessageBox.Show(                              //prompt to save changes
                    CenterpointUIResources.Strings.DoYouWantToSaveYourChanges, 
                    CenterpointUIResources.Strings.SaveChanges, 
                    MessageBoxButtons.YesNoCancel);

                if (promptToSave == DialogResult.Yes)
                {
                    tsbSave_Click(null, e);
                }
                else if(promptToSave == DialogResult.Cancel)
                {
                    e.Cancel = true;
                }
            }
        }

        /// <summary>
        /// The branch column compares the cell values as text and breaks ties by ship date; the
        /// date columns compare the values as DateTime and break ties by the branch text. If either
        /// value is null, or any exception occurs (such as a non-DateTime in a date column),
        /// Handled is false and the grid compares the values itself.
        /// </summary>
        private void dgvShippingCalendarDetails_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            try
            {
                if (e.CellValue1 != null && e.CellValue2 != null)
                {
                    DataGridViewColumn column = e.Column;
                    if (column == dgvShippingCalendarDetails.Columns[0]) //Holds manufacturing branch
                    {
                        string value1 = e.CellValue1.ToString();
                        string value2 = e.CellValue2.ToString();

                        e.SortResult = string.Compare(value1, value2);

                        // Example: with equal branch text and ship date d1 earlier than d2,
                        // DateTime.Compare gives a negative result, so the d1 row comes first in
                        // ascending order.
                        if (e.SortResult == 0 && this.dgvShippingCalendarDetails.Rows[e.RowIndex1].Cells[3].Value is DateTime && this.dgvShippingCalendarDetails.Rows[e.RowIndex2].Cells[3].Value is DateTime) //if the names are equal, sort them by ship date.
                        {
                            var date1 = (DateTime) this.dgvShippingCalendarDetails.Rows[e.RowIndex1].Cells[3].Value;
                            var date2 = (DateTime) this.dgvShippingCalendarDetails.Rows[e.RowIndex2].Cells[3].Value;

                            e.SortResult = DateTime.Compare(date1, date2);
                        }

                        e.Handled = true;
                    }
                    else
                    {
                        e.SortResult = DateTime.Compare((DateTime) e.CellValue1, (DateTime) e.CellValue2);
                        if (e.SortResult == 0)
                        {
                            string value1 = dgvShippingCalendarDetails.Rows[e.RowIndex1].Cells[0].Value.ToString();
                            string value2 = dgvShippingCalendarDetails.Rows[e.RowIndex2].Cells[0].Value.ToString();

                            e.SortResult = string.Compare(value1, value2);
                        }
                        
                        e.Handled = true;
                    }


            } 
                
            }
            catch
            {
                e.Handled = false;
            }
        }

        #endregion

        /// <summary>
        /// Disposes the designer components when disposing is true, then lets the base form release
        /// the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer layout. SortCompare for the details grid and SelectionChanged for the calendar
        /// list are wired here, while the details grid's other handlers are attached in the Load
        /// handler.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormShippingCalenderGrid));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.gbShippingCalendarGrids = new System.Windows.Forms.GroupBox();
            this.tsShippingCalendar = new System.Windows.Forms.ToolStrip();
            this.tsbAddShippingCalendar = new System.Windows.Forms.ToolStripButton();
            this.tsbEditShippingCalendar = new System.Windows.Forms.ToolStripButton();
            this.tsbDeleteShippingCalendar = new System.Windows.Forms.ToolStripButton();
            this.tsbCopyCalendar = new System.Windows.Forms.ToolStripButton();
            this.dgvShippingCalendarGrids = new System.Windows.Forms.DataGridView();
            this.ShippingCalendarGrids = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.GuidColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gbAddEditCalendarGrids = new System.Windows.Forms.GroupBox();
            this.dgvShippingCalendarDetails = new System.Windows.Forms.DataGridView();
            this.tsAddEditCalendar = new System.Windows.Forms.ToolStrip();
            this.tsbNewRow = new System.Windows.Forms.ToolStripButton();
            this.tsbDeleteRow = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbCopyRow = new System.Windows.Forms.ToolStripButton();
            this.tsbPaste = new System.Windows.Forms.ToolStripButton();
            this.tsbInsertCopiedRows = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbSave = new System.Windows.Forms.ToolStripButton();
            this.tsbCancel = new System.Windows.Forms.ToolStripButton();
            this.tbName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gbShippingCalendarGrids.SuspendLayout();
            this.tsShippingCalendar.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShippingCalendarGrids)).BeginInit();
            this.gbAddEditCalendarGrids.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShippingCalendarDetails)).BeginInit();
            this.tsAddEditCalendar.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbShippingCalendarGrids
            // 
            resources.ApplyResources(this.gbShippingCalendarGrids, "gbShippingCalendarGrids");
            this.gbShippingCalendarGrids.Controls.Add(this.tsShippingCalendar);
            this.gbShippingCalendarGrids.Controls.Add(this.dgvShippingCalendarGrids);
            this.gbShippingCalendarGrids.Name = "gbShippingCalendarGrids";
            this.gbShippingCalendarGrids.TabStop = false;
            // 
            // tsShippingCalendar
            // 
            this.tsShippingCalendar.BackColor = System.Drawing.Color.Transparent;
            this.tsShippingCalendar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsShippingCalendar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAddShippingCalendar,
            this.tsbEditShippingCalendar,
            this.tsbDeleteShippingCalendar,
            this.tsbCopyCalendar});
            resources.ApplyResources(this.tsShippingCalendar, "tsShippingCalendar");
            this.tsShippingCalendar.Name = "tsShippingCalendar";
            // 
            // tsbAddShippingCalendar
            // 
            resources.ApplyResources(this.tsbAddShippingCalendar, "tsbAddShippingCalendar");
            this.tsbAddShippingCalendar.Name = "tsbAddShippingCalendar";
            this.tsbAddShippingCalendar.Click += new System.EventHandler(this.tsbAddShippingCalendar_Click);
            // 
            // tsbEditShippingCalendar
            // 
            resources.ApplyResources(this.tsbEditShippingCalendar, "tsbEditShippingCalendar");
            this.tsbEditShippingCalendar.Name = "tsbEditShippingCalendar";
            this.tsbEditShippingCalendar.Click += new System.EventHandler(this.tsbEditShippingCalendar_Click);
            // 
            // tsbDeleteShippingCalendar
            // 
            resources.ApplyResources(this.tsbDeleteShippingCalendar, "tsbDeleteShippingCalendar");
            this.tsbDeleteShippingCalendar.Name = "tsbDeleteShippingCalendar";
            this.tsbDeleteShippingCalendar.Click += new System.EventHandler(this.tsbDeleteShippingCalendar_Click);
            // 
            // tsbCopyCalendar
            // 
            resources.ApplyResources(this.tsbCopyCalendar, "tsbCopyCalendar");
            this.tsbCopyCalendar.Name = "tsbCopyCalendar";
            this.tsbCopyCalendar.Click += new System.EventHandler(this.tsbCopyCalendar_Click);
            // 
            // dgvShippingCalendarGrids
            // 
            this.dgvShippingCalendarGrids.AllowUserToAddRows = false;
            this.dgvShippingCalendarGrids.AllowUserToDeleteRows = false;
            this.dgvShippingCalendarGrids.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvShippingCalendarGrids, "dgvShippingCalendarGrids");
            this.dgvShippingCalendarGrids.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvShippingCalendarGrids.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvShippingCalendarGrids.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dgvShippingCalendarGrids.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvShippingCalendarGrids.ColumnHeadersVisible = false;
            this.dgvShippingCalendarGrids.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ShippingCalendarGrids,
            this.GuidColumn});
            this.dgvShippingCalendarGrids.MultiSelect = false;
            this.dgvShippingCalendarGrids.Name = "dgvShippingCalendarGrids";
            this.dgvShippingCalendarGrids.ReadOnly = true;
            this.dgvShippingCalendarGrids.RowHeadersVisible = false;
            this.dgvShippingCalendarGrids.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dgvShippingCalendarGrids.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvShippingCalendarGrids.ShowCellErrors = false;
            this.dgvShippingCalendarGrids.ShowEditingIcon = false;
            this.dgvShippingCalendarGrids.ShowRowErrors = false;
            this.dgvShippingCalendarGrids.SelectionChanged += new System.EventHandler(this.dgvShippingCalendarGrids_SelectionChanged);
            // 
            // ShippingCalendarGrids
            // 
            resources.ApplyResources(this.ShippingCalendarGrids, "ShippingCalendarGrids");
            this.ShippingCalendarGrids.Name = "ShippingCalendarGrids";
            this.ShippingCalendarGrids.ReadOnly = true;
            // 
            // GuidColumn
            // 
            resources.ApplyResources(this.GuidColumn, "GuidColumn");
            this.GuidColumn.Name = "GuidColumn";
            this.GuidColumn.ReadOnly = true;
            // 
            // gbAddEditCalendarGrids
            // 
            resources.ApplyResources(this.gbAddEditCalendarGrids, "gbAddEditCalendarGrids");
            this.gbAddEditCalendarGrids.Controls.Add(this.dgvShippingCalendarDetails);
            this.gbAddEditCalendarGrids.Controls.Add(this.tsAddEditCalendar);
            this.gbAddEditCalendarGrids.Controls.Add(this.tbName);
            this.gbAddEditCalendarGrids.Controls.Add(this.lblName);
            this.gbAddEditCalendarGrids.Name = "gbAddEditCalendarGrids";
            this.gbAddEditCalendarGrids.TabStop = false;
            // 
            // dgvShippingCalendarDetails
            // 
            this.dgvShippingCalendarDetails.AllowUserToAddRows = false;
            resources.ApplyResources(this.dgvShippingCalendarDetails, "dgvShippingCalendarDetails");
            this.dgvShippingCalendarDetails.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvShippingCalendarDetails.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            this.dgvShippingCalendarDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvShippingCalendarDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvShippingCalendarDetails.Name = "dgvShippingCalendarDetails";
            this.dgvShippingCalendarDetails.SortCompare += new System.Windows.Forms.DataGridViewSortCompareEventHandler(this.dgvShippingCalendarDetails_SortCompare);
            // 
            // tsAddEditCalendar
            // 
            this.tsAddEditCalendar.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.tsAddEditCalendar, "tsAddEditCalendar");
            this.tsAddEditCalendar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsAddEditCalendar.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbNewRow,
            this.tsbDeleteRow,
            this.toolStripSeparator1,
            this.tsbCopyRow,
            this.tsbPaste,
            this.tsbInsertCopiedRows,
            this.toolStripSeparator2,
            this.tsbSave,
            this.tsbCancel});
            this.tsAddEditCalendar.Name = "tsAddEditCalendar";
            // 
            // tsbNewRow
            // 
            resources.ApplyResources(this.tsbNewRow, "tsbNewRow");
            this.tsbNewRow.Name = "tsbNewRow";
            this.tsbNewRow.Click += new System.EventHandler(this.tsbNewRow_Click);
            // 
            // tsbDeleteRow
            // 
            resources.ApplyResources(this.tsbDeleteRow, "tsbDeleteRow");
            this.tsbDeleteRow.Name = "tsbDeleteRow";
            this.tsbDeleteRow.Click += new System.EventHandler(this.tsbDeleteRow_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // tsbCopyRow
            // 
            resources.ApplyResources(this.tsbCopyRow, "tsbCopyRow");
            this.tsbCopyRow.Name = "tsbCopyRow";
            this.tsbCopyRow.Click += new System.EventHandler(this.tsbCopyRow_Click);
            // 
            // tsbPaste
            // 
            resources.ApplyResources(this.tsbPaste, "tsbPaste");
            this.tsbPaste.Name = "tsbPaste";
            this.tsbPaste.Click += new System.EventHandler(this.tsbPaste_Click);
            // 
            // tsbInsertCopiedRows
            // 
            resources.ApplyResources(this.tsbInsertCopiedRows, "tsbInsertCopiedRows");
            this.tsbInsertCopiedRows.Name = "tsbInsertCopiedRows";
            this.tsbInsertCopiedRows.Click += new System.EventHandler(this.tsbInsertCopiedRows_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // tsbSave
            // 
            resources.ApplyResources(this.tsbSave, "tsbSave");
            this.tsbSave.Name = "tsbSave";
            this.tsbSave.Click += new System.EventHandler(this.tsbSave_Click);
            // 
            // tsbCancel
            // 
            resources.ApplyResources(this.tsbCancel, "tsbCancel");
            this.tsbCancel.Name = "tsbCancel";
            this.tsbCancel.Click += new System.EventHandler(this.tsbCancel_Click);
            // 
            // tbName
            // 
            resources.ApplyResources(this.tbName, "tbName");
            this.tbName.Name = "tbName";
            this.tbName.TextChanged += new System.EventHandler(this.tbName_TextChanged);
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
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
            // FormShippingCalenderGrid
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.gbAddEditCalendarGrids);
            this.Controls.Add(this.gbShippingCalendarGrids);
            this.Name = "FormShippingCalenderGrid";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormShippingCalenderGrid_FormClosing);
            this.Load += new System.EventHandler(this.FormShippingCalenderGrid_Load);
            this.gbShippingCalendarGrids.ResumeLayout(false);
            this.gbShippingCalendarGrids.PerformLayout();
            this.tsShippingCalendar.ResumeLayout(false);
            this.tsShippingCalendar.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShippingCalendarGrids)).EndInit();
            this.gbAddEditCalendarGrids.ResumeLayout(false);
            this.gbAddEditCalendarGrids.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvShippingCalendarDetails)).EndInit();
            this.tsAddEditCalendar.ResumeLayout(false);
            this.tsAddEditCalendar.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox gbShippingCalendarGrids;
        private System.Windows.Forms.ToolStrip tsShippingCalendar;
        private System.Windows.Forms.ToolStripButton tsbAddShippingCalendar;
        private System.Windows.Forms.ToolStripButton tsbEditShippingCalendar;
        private System.Windows.Forms.ToolStripButton tsbDeleteShippingCalendar;
        private System.Windows.Forms.ToolStripButton tsbCopyCalendar;
        private System.Windows.Forms.GroupBox gbAddEditCalendarGrids;
        private System.Windows.Forms.ToolStrip tsAddEditCalendar;
        private System.Windows.Forms.ToolStripButton tsbNewRow;
        private System.Windows.Forms.ToolStripButton tsbDeleteRow;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton tsbCopyRow;
        private System.Windows.Forms.ToolStripButton tsbPaste;
        private System.Windows.Forms.ToolStripButton tsbInsertCopiedRows;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton tsbSave;
        private System.Windows.Forms.ToolStripButton tsbCancel;
        private System.Windows.Forms.TextBox tbName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Button btnClose;
        public System.Windows.Forms.DataGridView dgvShippingCalendarGrids;
        private System.Windows.Forms.DataGridViewTextBoxColumn ShippingCalendarGrids;
        private System.Windows.Forms.DataGridViewTextBoxColumn GuidColumn;
        private System.Windows.Forms.DataGridView dgvShippingCalendarDetails;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
    }
}
