/*
 * A dialog for editing which shipping calendar applies to which shipping branch for one client
 * ship address. On Load it fetches branches and calendars through m_RDA, builds two combo-box
 * columns and a hidden ID column, and fills one row per stored association, painting red any cell
 * whose branch or calendar is no longer in those lists; Shown then reports such cells. Adding,
 * deleting and editing rows update the in-memory list _clientShippingCalendarAssociations through
 * its IsNew, WasDeleted and WasAltered flags, and Submit validates that list before handing it to
 * SaveShippingCalendarAssociation. Grid rows and list entries are matched only by the association
 * ID held in the hidden third column.
 */
using ZALDETIA.AdministrativeUI.AdministrativeUIresources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.AdministrativeUI
{
    public class FormShippingCalendarGridAssociation : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;  // Help Provider Component for Context-Sensitive Help
        #region Constants
        private const string HELP_FILE_NAME = "CalnoVio.chm";  // Name of the Help File.
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";  // Default page to be displayed.
        #endregion

        /// <summary>
        /// Data-access object used for the client name, the branch and calendar lists, the stored
        /// associations and the final save.
        /// </summary>
        private ARemoteDataAccessSQL m_RDA;
        private Guid m_gClientID;
        private Guid m_gClientShipID;
        private ShippingBranchList _shippingBranches;
        private List<Tuple<Guid, string>> _shippingCalendars;
        /// <summary>
        /// Set in Load; when true, emptying the grid disables Submit again, because every remaining
        /// change would only concern unsaved rows that were dropped from the list.
        /// </summary>
        private bool m_bBeganWithZeroAssociations;
        /// <summary>
        /// This flag and the one below are set in Load and read in Shown, so each warning is shown
        /// at most once, however many rows are invalid.
        /// </summary>
        private bool m_bInvalidCalendar;
        private bool m_bInvalidBranch;
        /// <summary>
        /// Holds every loaded association plus rows added here; deleted saved rows stay in it,
        /// flagged WasDeleted. The constructor's empty list is replaced in Load.
        /// </summary>
        private List<ClientShippingCalendarAssociation> _clientShippingCalendarAssociations;

        /// <summary>
        /// Column indices; they match the order in which Load adds the columns.
        /// </summary>
        const int SHIPPING_BRANCH_COL = 0;
        const int SHIPPING_CALENDAR_COL = 1;
        const int ASSOCIATION_ID_COL = 2;

        private IContainer components;
        private GroupBox groupBox1;
        private ToolStrip tsAddDeleteRows;
        private ToolStripButton tsbAddRow;
        private ToolStripButton tsbDeleteRow;
        private DataGridView dgvAssignments;
        private Button btnSubmit;
        private Button btnCancel;

        public FormShippingCalendarGridAssociation(Icon Icon, ARemoteDataAccessSQL RDA, Guid ClientID, Guid ClientShipID)
        {
            // Must run first, because it creates the controls and the help and title setup below
            // uses the form.
            InitializeComponent();
            this.Icon = Icon;

            // Help provider object for displaying HTML help file.
            hpHelpProvider = new HelpProvider();
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            this.HelpButton = true;

            m_RDA = RDA;
            m_gClientID = ClientID;
            m_gClientShipID = ClientShipID;

            // The client name is appended to the title text taken from the form resources.
            this.Text += m_RDA.GetClientName(ClientID);

            this._clientShippingCalendarAssociations = new List<ClientShippingCalendarAssociation>();
        }

        private void tsbAddRow_Click(object sender, EventArgs e)
        {
            // Grows the grid by one blank row; AllowUserToAddRows is false, so this button is the
            // only way to add one.
            dgvAssignments.RowCount++;
            // A new entry gets a fresh ID and empty branch and calendar IDs; IsNew lets delete
            // drop it outright instead of flagging it.
            ClientShippingCalendarAssociation tempCSCA = new ClientShippingCalendarAssociation(Guid.NewGuid(), m_gClientID, Guid.Empty, Guid.Empty, m_gClientShipID);
            tempCSCA.IsNew = true;
            _clientShippingCalendarAssociations.Add(tempCSCA);

            // Writing the ID into the hidden column links this grid row to the list entry for
            // later edits and deletes.
            dgvAssignments.Rows[dgvAssignments.RowCount - 1].Cells[ASSOCIATION_ID_COL].Value = tempCSCA.ID.ToString();

            btnSubmit.Enabled = true;
            tsbDeleteRow.Enabled = true;
        }

        private void tsbDeleteRow_Click(object sender, EventArgs e)
        {
            // With only a cell selected, its row is selected so the code below can work on
            // SelectedRows[0]; with nothing selected, nothing happens.
            if (dgvAssignments.SelectedRows.Count == 0)
            {
                if(dgvAssignments.SelectedCells.Count != 0)
                {
                    dgvAssignments.Rows[dgvAssignments.SelectedCells[0].RowIndex].Selected = true;
                }
                else
                {
                    return;
                }
            }

            // Column 2 is ASSOCIATION_ID_COL.
            if (!string.IsNullOrEmpty(dgvAssignments.SelectedRows[0].Cells[2].Value.ToString()))
            {
                Guid toDeleteId = Guid.Parse(dgvAssignments.SelectedRows[0].Cells[2].Value.ToString());
                ClientShippingCalendarAssociation tempCSCA = _clientShippingCalendarAssociations.Find(x => x.ID == toDeleteId);

                if (tempCSCA != null)
                {
                    // Unsaved entries are dropped from the list; saved ones are kept with
                    // WasDeleted set so the save can act on them.
                    if (tempCSCA.IsNew)
                    {
                        _clientShippingCalendarAssociations.Remove(tempCSCA);
                    }
                    else
                    {
                        tempCSCA.WasDeleted = true;
                    }
                }
            }

            dgvAssignments.Rows.Remove(dgvAssignments.SelectedRows[0]);
            btnSubmit.Enabled = true;

            // Delete is disabled once the grid is empty; Submit stays enabled if the form began
            // with saved rows, since their deletion still has to be saved.
            if (dgvAssignments.Rows.Count == 0)
            {
                if (m_bBeganWithZeroAssociations)
                {
                    btnSubmit.Enabled = false;
                }
                tsbDeleteRow.Enabled = false;
            }
        }

        private void btnSubmit_Click(object sender, EventArgs e)
        {
            //check for dupes before saving
            List<int> hashes = new List<int>();

            // Two active entries count as duplicates when their GetHashCode values are equal;
            // entries flagged WasDeleted are skipped.
            foreach (ClientShippingCalendarAssociation csca in _clientShippingCalendarAssociations)
            {
                if (!csca.WasDeleted)
                {
                    int temp = csca.GetHashCode();
                    if (!hashes.Contains(temp))
                    {
                        hashes.Add(temp);
                    }
                    else
                    {
                        MessageBox.Show(Strings.TheFormContainsRowsWithDuplicateDataPleaseCorrectBeforeSaving, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                }
            }

            //remove the associations that have neither a branch nor a calendar.
            List<ClientShippingCalendarAssociation> csForRemoval = _clientShippingCalendarAssociations.Where(x => x.ShippingBranchID == Guid.Empty && x.ShippingCalendarID == Guid.Empty).ToList();

            foreach(ClientShippingCalendarAssociation csca in csForRemoval)
            {
                _clientShippingCalendarAssociations.Remove(csca);
            }

            if (_clientShippingCalendarAssociations.Any(x => x.ShippingBranchID == Guid.Empty || x.ShippingCalendarID == Guid.Empty))
            {
                //one or more rows has missing data in it.
                MessageBox.Show(Strings.TheFormContainsEmptyValuesPleaseCorrectBeforeSaving, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Putting the blank entries back keeps every remaining grid row matched to a list
                // entry so the user can fix and resubmit.
                _clientShippingCalendarAssociations.AddRange(csForRemoval);
                return;
            }

            // The whole list goes to the save, including WasDeleted and WasAltered entries; the
            // form closes only if the save reports success.
            if (m_RDA.SaveShippingCalendarAssociation(_clientShippingCalendarAssociations))
            {
                this.Close();
            }
            else
            {
                MessageBox.Show(Strings.ErrorSavingToDatabase, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // As above, the blank entries are restored so the grid and list stay in step after
                // a failed save.
                _clientShippingCalendarAssociations.AddRange(csForRemoval);
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void dgvAssignments_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            // Clears any red marking applied in Load once the user changes the cell, and enables
            // Submit.
            if(dgvAssignments[e.ColumnIndex, e.RowIndex] != null)
            {
                dgvAssignments[e.ColumnIndex, e.RowIndex].Style.BackColor = Color.White;
                btnSubmit.Enabled = true;
            }

            DataGridViewRow rowChanged = dgvAssignments.Rows[e.RowIndex];
            // Reads the ID from the hidden column to find the matching list entry.
            Guid associationId = Guid.Parse(rowChanged.Cells[ASSOCIATION_ID_COL].Value.ToString());
            ClientShippingCalendarAssociation tempCSCA = _clientShippingCalendarAssociations.Find(x => x.ID == associationId);

            // Only the branch and calendar columns update the entry; a change in the ID column
            // matches no case.
            switch (e.ColumnIndex)
            {
                case SHIPPING_BRANCH_COL:
                    {
                        Guid gShippingBranchID = Guid.Empty;

                        // The cast works because both combo columns use Guid values as their
                        // ValueMember. A null value leaves the stored ID unchanged.
                        if (rowChanged.Cells[SHIPPING_BRANCH_COL].Value != null)
                        {
                            gShippingBranchID = (Guid)(rowChanged.Cells[SHIPPING_BRANCH_COL].Value);
                            // WasAltered is set only when the chosen ID differs from the stored
                            // one, so re-picking the same value marks nothing.
                            if (gShippingBranchID != tempCSCA.ShippingBranchID)
                            {
                                tempCSCA.ShippingBranchID = gShippingBranchID;
                                tempCSCA.WasAltered = true;
                            }
                        }
                        break;
                    }
                case SHIPPING_CALENDAR_COL:
                    {
                        Guid gShipCalendarID = Guid.Empty;
                        if (rowChanged.Cells[SHIPPING_CALENDAR_COL].Value != null)
                        {
                            gShipCalendarID = (Guid)(rowChanged.Cells[SHIPPING_CALENDAR_COL].Value);
                            if (gShipCalendarID != tempCSCA.ShippingCalendarID)
                            {
                                tempCSCA.ShippingCalendarID = gShipCalendarID;
                                tempCSCA.WasAltered = true;
                            }
                        }
                        break;
                    }
            }
        }

        private void FormShippingCalendarGridAssociation_Load(object sender, EventArgs e)
        {
            btnSubmit.Enabled = false;
            // The handler is attached here rather than in InitializeComponent.
            this.dgvAssignments.CellValueChanged += dgvAssignments_CellValueChanged;
            DataGridViewComboBoxColumn shippingBranchColumn = new DataGridViewComboBoxColumn();
            _shippingBranches = m_RDA.GetShippingBranches();
            // Branches are sorted by name so the combo list appears in alphabetical order.
            _shippingBranches.Sort((x, y) => x.Name.CompareTo(y.Name));

            DataGridViewComboBoxCellAllowDuplicateDisplay tempComboBoxColumns = new DataGridViewComboBoxCellAllowDuplicateDisplay();
            tempComboBoxColumns.FlatStyle = FlatStyle.Flat;
            tempComboBoxColumns.DataSource = _shippingBranches;
            tempComboBoxColumns.DisplayMember = "Name";
            tempComboBoxColumns.ValueMember = "ShippingBranchID";
            shippingBranchColumn.HeaderText = Strings.ShippingBranch;
            shippingBranchColumn.CellTemplate = tempComboBoxColumns;
            this.dgvAssignments.Columns.Add(shippingBranchColumn);

            DataGridViewComboBoxColumn calendarColumn = new DataGridViewComboBoxColumn();

            // The calendar dictionary is copied into tuples so the combo can bind Item2 as the
            // shown name and Item1 as the Guid value, then sorted by name.
            Dictionary<Guid, string> dicCalendarList = m_RDA.LoadAllShippingCalendars();
            _shippingCalendars = new List<Tuple<Guid, string>>();
            foreach (KeyValuePair<Guid, string> kvp in dicCalendarList)
            {
                _shippingCalendars.Add(new Tuple<Guid, string>(kvp.Key, kvp.Value));
            }

            _shippingCalendars.Sort((x, y) => x.Item2.CompareTo(y.Item2));

            tempComboBoxColumns = new DataGridViewComboBoxCellAllowDuplicateDisplay();
            tempComboBoxColumns.FlatStyle = FlatStyle.Flat;
            tempComboBoxColumns.DataSource = _shippingCalendars;
            tempComboBoxColumns.DisplayMember = "Item2";
            tempComboBoxColumns.ValueMember = "Item1";
            calendarColumn.HeaderText = Strings.Calendar;

            calendarColumn.CellTemplate = tempComboBoxColumns;
            this.dgvAssignments.Columns.Add(calendarColumn);

            // With no calendars the method stops after adding two columns: add and delete are
            // disabled, no ID column or rows are added, and Submit stays disabled.
            if (dicCalendarList.Count == 0)
            {
                MessageBox.Show(Strings.NoCalendarsAreAvailableYouMustSetUpTheShippingCalendarGridsBeforeProceeding, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
                tsbAddRow.Enabled = false;
                tsbDeleteRow.Enabled = false;
                return;
            }

            DataGridViewTextBoxColumn idColumn = new DataGridViewTextBoxColumn();

            calendarColumn.FlatStyle = FlatStyle.Flat;
            idColumn.ReadOnly = true;
            idColumn.Visible = false;

            this.dgvAssignments.Columns.Add(idColumn);

            _clientShippingCalendarAssociations = m_RDA.LoadShippingCalendarAssociationByClientShipAddress(m_gClientShipID);

            // Recorded before any edits, for the Submit rule in tsbDeleteRow_Click.
            m_bBeganWithZeroAssociations = _clientShippingCalendarAssociations.Count == 0;

            foreach (ClientShippingCalendarAssociation csca in _clientShippingCalendarAssociations)
            {
                bool bRowInvalidBranch = false;
                bool bRowInvalidCalendar = false;

                // A stored branch or calendar ID is invalid when it is missing from the lists just
                // loaded; the row is still shown, with that cell painted red.
                if (!_shippingBranches.Any(x => x.ShippingBranchID == csca.ShippingBranchID))
                {
                    m_bInvalidBranch = true;
                    bRowInvalidBranch = true;
                }

                if (!dicCalendarList.ContainsKey(csca.ShippingCalendarID))
                {
                    m_bInvalidCalendar = true;
                    bRowInvalidCalendar = true;
                }

                // Values are given in column order: branch, calendar, then the hidden ID.
                dgvAssignments.Rows.Add(csca.ShippingBranchID, csca.ShippingCalendarID, csca.ID);
                
                if(bRowInvalidBranch)
                {
                    dgvAssignments.Rows[dgvAssignments.Rows.Count - 1].Cells[SHIPPING_BRANCH_COL].Style.BackColor = Color.Red;
                }

                if(bRowInvalidCalendar)
                {
                    dgvAssignments.Rows[dgvAssignments.Rows.Count - 1].Cells[SHIPPING_CALENDAR_COL].Style.BackColor = Color.Red;
                }
            }
        }

        /// <summary>
        /// Runs once the form is on screen, so the warnings about invalid stored assignments appear
        /// over the loaded grid.
        /// </summary>
        private void FormShippingCalendarGridAssociation_Shown(object sender, EventArgs e)
        {
            if (m_bInvalidBranch)
            {
                MessageBox.Show(Strings.AShippingBranchAssignmentIsNoLongerValid, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            if (m_bInvalidCalendar)
            {
                MessageBox.Show(Strings.ACalendarAssignmentIsNoLongerValid, Strings.ShippingCalendar, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Disposes the designer component container along with the form.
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
        /// Creates the controls, applies resource-based layout and text, and wires the button, Load
        /// and Shown handlers.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(FormShippingCalendarGridAssociation));
            DataGridViewCellStyle columnHeadersStyle = new DataGridViewCellStyle();
            DataGridViewCellStyle rowHeadersStyle = new DataGridViewCellStyle();
            this.groupBox1 = new GroupBox();
            this.tsAddDeleteRows = new ToolStrip();
            this.tsbAddRow = new ToolStripButton();
            this.tsbDeleteRow = new ToolStripButton();
            this.dgvAssignments = new DataGridView();
            this.btnSubmit = new Button();
            this.btnCancel = new Button();
            this.groupBox1.SuspendLayout();
            this.tsAddDeleteRows.SuspendLayout();
            ((ISupportInitialize)(this.dgvAssignments)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.tsAddDeleteRows);
            this.groupBox1.Controls.Add(this.dgvAssignments);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // tsAddDeleteRows
            // 
            this.tsAddDeleteRows.BackColor = Color.Transparent;
            this.tsAddDeleteRows.GripStyle = ToolStripGripStyle.Hidden;
            this.tsAddDeleteRows.Items.AddRange(new ToolStripItem[] {
                this.tsbAddRow,
                this.tsbDeleteRow});
            resources.ApplyResources(this.tsAddDeleteRows, "tsAddDeleteRows");
            this.tsAddDeleteRows.Name = "tsAddDeleteRows";
            // 
            // tsbAddRow
            // 
            resources.ApplyResources(this.tsbAddRow, "tsbAddRow");
            this.tsbAddRow.Name = "tsbAddRow";
            this.tsbAddRow.Click += new EventHandler(this.tsbAddRow_Click);
            // 
            // tsbDeleteRow
            // 
            resources.ApplyResources(this.tsbDeleteRow, "tsbDeleteRow");
            this.tsbDeleteRow.Name = "tsbDeleteRow";
            this.tsbDeleteRow.Click += new EventHandler(this.tsbDeleteRow_Click);
            // 
            // dgvAssignments
            // 
            this.dgvAssignments.AllowUserToAddRows = false;
            this.dgvAssignments.AllowUserToDeleteRows = false;
            this.dgvAssignments.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvAssignments, "dgvAssignments");
            this.dgvAssignments.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvAssignments.CellBorderStyle = DataGridViewCellBorderStyle.None;
            columnHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            columnHeadersStyle.BackColor = SystemColors.Control;
            columnHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            columnHeadersStyle.ForeColor = SystemColors.WindowText;
            columnHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            columnHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            columnHeadersStyle.WrapMode = DataGridViewTriState.False;
            this.dgvAssignments.ColumnHeadersDefaultCellStyle = columnHeadersStyle;
            this.dgvAssignments.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvAssignments.Name = "dgvAssignments";
            rowHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            rowHeadersStyle.BackColor = SystemColors.Control;
            rowHeadersStyle.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            rowHeadersStyle.ForeColor = SystemColors.WindowText;
            rowHeadersStyle.SelectionBackColor = SystemColors.Highlight;
            rowHeadersStyle.SelectionForeColor = SystemColors.HighlightText;
            rowHeadersStyle.WrapMode = DataGridViewTriState.False;
            this.dgvAssignments.RowHeadersDefaultCellStyle = rowHeadersStyle;
            this.dgvAssignments.ShowCellErrors = false;
            this.dgvAssignments.ShowEditingIcon = false;
            this.dgvAssignments.ShowRowErrors = false;
            // 
            // btnSubmit
            // 
            resources.ApplyResources(this.btnSubmit, "btnSubmit");
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new EventHandler(this.btnSubmit_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // FormShippingCalendarGridAssociation
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnSubmit);
            this.Controls.Add(this.btnCancel);
            this.Name = "FormShippingCalendarGridAssociation";
            this.Load += new EventHandler(this.FormShippingCalendarGridAssociation_Load);
            this.Shown += new EventHandler(this.FormShippingCalendarGridAssociation_Shown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.tsAddDeleteRows.ResumeLayout(false);
            this.tsAddDeleteRows.PerformLayout();
            ((ISupportInitialize)(this.dgvAssignments)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
