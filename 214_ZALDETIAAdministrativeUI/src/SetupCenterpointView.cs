/*
 * Dialog for building or editing a view definition. The user picks a view type, moves fields from
 * a list into a grid, and sets each field's width, sort index, sort direction and group flag, then
 * saves through the application object. Each grid row keeps its field object in Tag. CreateView
 * rebuilds a CenterpointView from those same objects in grid order, so cell edits, renumbering and
 * saving all act on one shared set of fields. Edits to sort-related cells run ValidateSortIndices,
 * which marks bad rows and enables the fix button. OK validates, puts grouped fields first and
 * saves.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

#endregion

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    ///   This class is used to create a view to be displayed
    ///   in the project view section of the main form. </summary>
    public partial class SetupCenterpointView : Form
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="SetupCenterpointView" /> class
        /// </summary>
        /// <param name="icon">The icon for the window.</param>
        /// <param name="appObject">The reference to the application object.</param>
        /// <param name="view">The main form view object.</param>
        public SetupCenterpointView(Icon icon, clsApplicationObject appObject, CenterpointViewDB view)
        {
            // Designer setup must run first, since every later step here reads or fills the
            // controls it creates.
            InitializeComponent();

            // The help provider handles help requests for the form, so the caption Help button and
            // F1 open the topic named by the constants below.
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            // HelpNamespace names the help file; the keyword together with the Topic navigator
            // opens that one page rather than an index or search.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = icon;

            // Kept for buttonOK_Click, which saves the view and sets its default flag through this
            // object's remote data access.
            m_oAppObject = appObject;

            // Filling the view type combo selects its first entry, which raises
            // SelectedIndexChanged and so loads the available field list before any existing view
            // is applied.
            Initialize();

            // With an existing view its stored ID and settings replace these defaults; a null view
            // leaves an empty grid for a new definition.
            if(view != null)
            {
                // LoadView fills the view type, name, description, check boxes and grid.
                LoadView(view.ConvertToCenterpointView());
            }
            else
            {
                // CreateView copies this into every view built here, so views built for a new
                // definition carry ID 0; the ID returned by the save is what the default flag call
                // uses.
                m_iViewID = 0;
            }

            // The sizes below are design values for 96 DPI, scaled by the screen's actual DPI: at
            // 144 DPI the header height becomes 36 * 144 / 96 = 54 pixels and each narrow column
            // 40 * 144 / 96 = 60.
            using(Graphics g = CreateGraphics())
            {
                dgvSelected.ColumnHeadersHeight = Convert.ToInt32((float) 36 * g.DpiY / (float) 96);
                chSortOrder.Width = Convert.ToInt32((float) 40 * g.DpiX / (float) 96);
                chGroup.Width = Convert.ToInt32((float) 40 * g.DpiX / (float) 96);
            }
        }

        #endregion

        #region Operations

        /// <summary>
        /// Initialize the control fields.
        /// </summary>
        private void Initialize()
        {
            LoadViewTypes();
        }

        /// <summary>
        /// Loads the view types.
        /// </summary>
        private void LoadViewTypes()
        {
            // BeginUpdate only stops redrawing while the items change; events still fire, so
            // selecting index 0 below reloads the field list.
            comboBoxViewType.BeginUpdate();
            comboBoxViewType.Items.Clear();

            // Every value of the enum becomes an item, boxed, so SelectedItem can be cast straight
            // back to CenterpointViewTypes elsewhere.
            foreach (CenterpointViewTypes viewType in Enum.GetValues(typeof(CenterpointViewTypes)))
            {
                comboBoxViewType.Items.Add(viewType);
            }

            // Selecting the first type gives the combo a value from the start, which CreateView
            // relies on when it casts SelectedItem.
            if(comboBoxViewType.Items.Count > 0)
            {
                comboBoxViewType.SelectedIndex = 0;
            }
            comboBoxViewType.EndUpdate();
        }

        /// <summary>
        /// Loads the view fields.
        /// </summary>
        private void LoadViewFields()
        {
            // The list is rebuilt from scratch on every type change; the grid's chosen rows are
            // not touched.
            lstAvailableFields.BeginUpdate();
            lstAvailableFields.Items.Clear();

            //check the type and load the corresponding fields only if the current index of the view is the first one whichi is Project 
            if(comboBoxViewType.SelectedItem != null && (CenterpointViewTypes) comboBoxViewType.SelectedItem == CenterpointViewTypes.ProjectGrid)
            {
                // Only ProjectGrid has fields to offer; any other type leaves the list empty. Each
                // item's Tag holds a new field object built from the enum value, and that same
                // instance is what AddField or a drag places into the grid, so later grid edits
                // change it too.
                foreach(CenterpointProjectGridFields field in Enum.GetValues(typeof(CenterpointProjectGridFields)))
                {
                    var item = new ListViewItem();
                    CenterPointViewFieldProjectGrid viewfield = new CenterPointViewFieldProjectGrid(field);
                    item.Text = viewfield.Name;
                    item.Tag = viewfield;
                    lstAvailableFields.Items.Add(item);
                }
            }

            lstAvailableFields.EndUpdate();
        }

        /// <summary>
        /// Adds the field.
        /// </summary>
        /// <param name="selField">The selected field.</param>
        private void AddField(ACenterpointViewField selField)
        {
            // Fields are matched by Name only, so a second copy of a field already in the grid is
            // refused with a message and nothing changes.
            if(CheckForDuplicateField(selField))
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Thisfieldisalreadyintheviewsoitwillnotbeadded,
                                AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);
                return;
            }

            var row = new DataGridViewRow();

            var index = string.Empty;

            // A negative DefaultSortIndex means the field is not sorted and shows as a blank cell;
            // 0 and above show as the number.
            if (selField.DefaultSortIndex >= 0)
            {
                index = selField.DefaultSortIndex.ToString();
            }
            else
            {
                index = "";
            }

            // Values go in grid column order: name, width, sort index, sort direction text, group
            // flag. The Tag set next links the row to its field, which CreateView, validation and
            // cell formatting all read.
            object[] row1 = { selField.Name, selField.ColumnWidth.ToString(), index, GetFieldSortDirection(selField), selField.IsGroup};
            dgvSelected.Rows.Add(row1);
            // The grid disallows the user's new-row line, so the appended row is always the last
            // one.
            dgvSelected.Rows[dgvSelected.Rows.Count - 1].Tag = selField;
        }

        /// <summary>
        /// Removes the row.
        /// </summary>
        /// <param name="row">The row.</param>
        private void RemoveRow(DataGridViewRow row)
        {
            // Only the grid row is removed; the field object keeps whatever width and sort values
            // were set on it, so a field taken from the available list carries them back when
            // added again.
            var field = (ACenterpointViewField) row.Tag;

            dgvSelected.Rows.Remove(row);
        }

        /// <summary>
        /// Checks for duplicate field.
        /// </summary>
        /// <param name="checkField">The check field.</param>
        /// <returns></returns>
        private bool CheckForDuplicateField(ACenterpointViewField checkField)
        {
            // Compares Name with ordinal string equality against the field in every row's Tag; an
            // empty grid yields false.
            foreach (DataGridViewRow row in dgvSelected.Rows)
            {
                if(((ACenterpointViewField) row.Tag).Name == checkField.Name)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Moves the row.
        /// </summary>
        /// <param name="row">The row.</param>
        /// <param name="newIndex">The new index.</param>
        /// <param name="colIndex"></param>
        private void MoveRow(DataGridViewRow row, int newIndex, int colIndex)
        {
            // Targets outside the current rows are ignored, so Move Up on the first row (target
            // -1) and Move Down on the last (target equal to the row count) do nothing.
            if(newIndex >= 0 && newIndex < dgvSelected.Rows.Count)
            {
                var field = (ACenterpointViewField) row.Tag;

                //delete row 
                dgvSelected.Rows.Remove(row);

                //reinsert in new postion
                if(newIndex >= dgvSelected.Rows.Count)
                {
                    // After the removal the grid has one row fewer, so a target equal to the new
                    // count means the end: with 5 rows, moving row 1 to index 4 leaves 4 rows and
                    // appends it as row 4.
                    dgvSelected.Rows.Add(row);
                }
                else
                {
                    dgvSelected.Rows.Insert(newIndex, row);
                }
                // Selecting the cell in the column the user was in keeps the moved row selected,
                // so the move buttons, which read the first selected cell, act on it again next
                // click.
                dgvSelected.Rows[newIndex].Cells[colIndex].Selected = true;
            }
        }

        /// <summary>
        /// Gets the field sort direction.
        /// </summary>
        /// <param name="oField">The o field.</param>
        /// <returns></returns>
        private static string GetFieldSortDirection(ACenterpointViewField oField)
        {
            // The strings match the items of the sort direction combo column, so the result can be
            // shown in that cell; a value outside these three gives an empty string.
            string sSortOrder = string.Empty;
            switch(oField.DefaultSortOrder)
            {
                case ACenterpointViewField.SortOrder.Ascending:
                    sSortOrder = "Asc";
                    break;
                case ACenterpointViewField.SortOrder.Descending:
                    sSortOrder = "Desc";
                    break;
                case ACenterpointViewField.SortOrder.None:
                    sSortOrder = "None";
                    break;
            }
            return sSortOrder;
        }

        /// <summary>
        /// Gets the field sort direction.
        /// </summary>
        /// <param name="sortDirection">The sort direction.</param>
        /// <returns></returns>
        private static ACenterpointViewField.SortOrder GetFieldSortDirection(string sortDirection)
        {
            ACenterpointViewField.SortOrder order = ACenterpointViewField.SortOrder.None;
            switch(sortDirection)
            {
                case "Asc":
                    order = ACenterpointViewField.SortOrder.Ascending;
                    break;
                case "Desc":
                    order = ACenterpointViewField.SortOrder.Descending;
                    break;
                case "None":
                    order = ACenterpointViewField.SortOrder.None;
                    break;
            }
            return order;
        }

        /// <summary>
        ///    Loads the specified view.
        /// </summary>
        /// <param name="view">The view.</param>
        private void LoadView(CenterpointView view)
        {
            // The ID is kept for CreateView to copy into the view that is saved.
            m_iViewID = view.ViewID;
            comboBoxViewType.SelectedItem = view.CenterpointViewType;
            textBoxDescription.Text = view.Description;
            textBoxName.Text = view.Name;
            checkBoxIsDefault.Checked = view.IsDefault;
            checkBoxGroupChildren.Checked = view.GroupChildren;
            PopulateGrid(view);
        }

        /// <summary>
        /// Resorts the fields.
        /// </summary>
        /// <param name="view">The view.</param>
        private void ResortFields(CenterpointView view)
        {
            // Combines the group, sort index and position comparers into one ranking;
            // FieldCompareByColumnIndex supplies each field's position in view.Fields.
            var comparerer = new ACenterpointViewField.ComplexFieldComparer(new ACenterpointViewField.FieldComparerByGroup(),
                                                                            new ACenterpointViewField.FieldComparerBySortIndex(),
                                                                            new FieldCompareByColumnIndex(view));

            var tempList = new List<ACenterpointViewField>();
            // Only grouped fields and fields that already have a sort index take part; unsorted,
            // ungrouped fields keep their negative index and are left alone.
            tempList.AddRange(Array.FindAll(view.Fields.ToArray(), m => (m.IsGroup || m.DefaultSortIndex >= 0)));

            // Only this temporary list is sorted; view.Fields, and so the grid order, stays as it
            // was, while the field objects inside are changed below.
            tempList.Sort(comparerer.Comparison);

            int lastSortIndex = -1;

            for (int i = 0; i < tempList.Count; i++)
            {
                // Indices are made strictly increasing in ranked order: a missing index, or one
                // not above the previous, becomes previous + 1, and gaps are kept. Indices -1, 2,
                // 2, 5 in ranked order become 0, 2, 3, 5.
                if(tempList[i].DefaultSortIndex < 0 || (i > 0 && tempList[i].DefaultSortIndex <= lastSortIndex))
                {
                    tempList[i].DefaultSortIndex = lastSortIndex + 1;
                }

                lastSortIndex = tempList[i].DefaultSortIndex;

                // A field with a sort index must have a direction, so None becomes Ascending.
                if(tempList[i].DefaultSortOrder == ACenterpointViewField.SortOrder.None)
                {
                    tempList[i].DefaultSortOrder = ACenterpointViewField.SortOrder.Ascending;
                }
            }
        }

        /// <summary>
        /// Ranks two fields by their positions in the given view's Fields list; since CreateView
        /// builds that list in row order, this ranks by grid order.
        /// </summary>
        private class FieldCompareByColumnIndex : ACenterpointViewField.AFieldComparer
        {
            private CenterpointView m_oView;

            public FieldCompareByColumnIndex(CenterpointView view)
            {
                m_oView = view;
            }

            public override int Comparison(ACenterpointViewField a, ACenterpointViewField b)
            {
                // IndexOf returns -1 for a field not in the list, which ranks it before every
                // listed field.
                return m_oView.Fields.IndexOf(a).CompareTo(m_oView.Fields.IndexOf(b));
            }
        }

        /// <summary>
        /// Populates the grid.
        /// </summary>
        /// <param name="view">The view.</param>
        private void PopulateGrid(CenterpointView view)
        {
            // The selected row's index, not its field, is remembered, so after the rebuild
            // whatever row sits at that position is selected again.
            int? lastSelRow = null;

            if(dgvSelected.SelectedRows.Count > 0)
            {
                lastSelRow = dgvSelected.SelectedRows[0].Index;
            }

            // Clearing drops the old rows together with their error marks; rows are then added in
            // view.Fields order, so row i gets field i as its Tag.
            dgvSelected.Rows.Clear();
            ACenterpointViewField field = null;

            for(int i = 0; i < view.Fields.Count; i++)
            {
                string sortIndex = "";
                field = view.Fields[i];
                // A negative index shows blank, as in AddField.
                if(field.DefaultSortIndex >= 0)
                {
                    sortIndex = field.DefaultSortIndex.ToString();
                }
                object[] row2 = { field.Name, field.ColumnWidth.ToString(), sortIndex, GetFieldSortDirection(field), field.IsGroup};
                dgvSelected.Rows.Add(row2);
                dgvSelected.Rows[i].Tag = field;
            }

            if(lastSelRow != null)
            {
                dgvSelected.Rows[lastSelRow.Value].Selected = true;
            }

            // Freshly built rows carry no error marks, so the fix button stays off until
            // ValidateSortIndices runs again and finds errors.
            btnFixSortErrors.Enabled = false;

            // Column widths follow the cells currently on screen.
            dgvSelected.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells);
        }

        /// <summary>
        /// Creates the view.
        /// </summary>
        /// <returns></returns>
        private CenterpointView CreateView()
        {
            //Set the field column and values.
            var view = new CenterpointView();
            // m_iViewID is 0 for a new definition or the loaded view's ID.
            view.ViewID = m_iViewID;
            view.CenterpointViewType = (CenterpointViewTypes) comboBoxViewType.SelectedItem;
            // Name and description are trimmed; CheckRequiredInfo rejects them when nothing is
            // left.
            view.Description = textBoxDescription.Text.Trim();
            view.IsDefault = checkBoxIsDefault.Checked;
            view.GroupChildren = checkBoxGroupChildren.Checked;
            view.Name = textBoxName.Text.Trim();
            // Fields are the row Tag objects themselves, in grid row order, so changing this
            // view's fields, as ResortFields does, changes the grid's fields too.
            foreach(DataGridViewRow row in dgvSelected.Rows)
            {
                var field = (ACenterpointViewField) row.Tag;
                view.Fields.Add(field);
            }
            return view;
        }

        /// <summary>
        /// Moves the fields to top.
        /// </summary>
        /// <param name="view">The view.</param>
        /// <param name="fieldPredicate">The list of fields to filter the view with.</param>
        /// <param name="fieldSorter">The comparisonn used to ssort fields.</param>
        private void MoveFieldsToTop(CenterpointView view, Predicate<ACenterpointViewField> fieldPredicate, Comparison<ACenterpointViewField> fieldSorter)
        {
            if (fieldPredicate != null)
            {
                var tempList = new List<ACenterpointViewField>(Array.FindAll(view.Fields.ToArray(), fieldPredicate));
                if (fieldSorter != null)
                {
                    tempList.Sort(fieldSorter);
                }
                tempList.Reverse();
                foreach (var field in tempList)
                {
                    view.Fields.Remove(field);
                    view.Fields.Insert(0, field);
                }
            }
        }

        /// <summary>
        /// Checks the required info.
        /// </summary>
        /// <param name="view">The view.</param>
        /// <returns></returns>
        private bool CheckRequiredInfo(CenterpointView view)
        {
            // Sort index errors are checked first and also marked in the grid; only the first
            // failing check is reported, in the order sort indices, name, description.
            if(!ValidateSortIndices(view))
            {
                var sb = new StringBuilder(AdministrativeUIresources.Strings.Theviewfieldssortindiceshavethefollowingerrors);
                sb.AppendLine();
                // Keyed by message text, so the one message shared by both rows of a duplicate
                // pair is listed once.
                var errorsAdded = new Dictionary<string, string>();
                foreach(DataGridViewRow row in dgvSelected.Rows)
                {
                    // Only rows tagged with a field and carrying an error text add a line.
                    if(row.ErrorText != string.Empty && row.Tag != null && (row.Tag is ACenterpointViewField) && !errorsAdded.ContainsKey(row.ErrorText))
                    {
                        errorsAdded.Add(row.ErrorText, row.ErrorText);
                        sb.AppendLine().Append(row.ErrorText);
                    }
                }
                MessageBox.Show(sb.ToString(), AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);

                return false;
            }

            // A name of only spaces counts as missing.
            if(textBoxName.Text.Trim().Length == 0)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Youmustgivetheviewaname, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);
                return false;
            }

            if(textBoxDescription.Text.Trim().Length == 0)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Youmustgivetheviewadescription, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns the largest DefaultSortIndex among grouped fields, or -1 when none are grouped;
        /// groups at 0 and 1 give 1.
        /// </summary>
        private int GetHighestGroupSortIndex(CenterpointView view)
        {
            var tempList = new List<ACenterpointViewField>();
            tempList.AddRange(Array.FindAll(view.Fields.ToArray(), m => m.IsGroup));
            if (tempList.Count > 0)
            {
                // Sorting ascending leaves the largest index last.
                tempList.Sort(delegate(ACenterpointViewField a, ACenterpointViewField b)
                {
                    return a.DefaultSortIndex.CompareTo(b.DefaultSortIndex);
                });
                return tempList[tempList.Count - 1].DefaultSortIndex;
            }
            return -1;
        }

        /// <summary>
        /// Validates the sort indices.
        /// </summary>
        /// <param name="view">The view.</param>
        /// <returns></returns>
        private bool ValidateSortIndices(CenterpointView view)
        {
            // Maps row index to message; a row keeps only the first message found for it.
            var errors = new Dictionary<int, string>();

            // Taken from the view's field objects, while every other check below reads the grid's
            // cell values.
            int groupHighestSortIndex = GetHighestGroupSortIndex(view);

            foreach (DataGridViewRow row in dgvSelected.Rows)
            {
                // Old marks are cleared on every row before checking, so a corrected row loses its
                // warning.
                row.ErrorText = null;
                row.Cells[chSortOrder.Index].ErrorText = null;
                row.Cells[chSortOrder.Index].ToolTipText = string.Empty;
                // A row already flagged as the later member of a duplicate pair skips its own
                // checks and shows only that duplicate message.
                if (errors.ContainsKey(row.Index))
                {
                    continue;
                }
                // Rule for ungrouped rows: a sort index from 0 up to the highest group index is an
                // error, because it must be above every group index. With groups at 0 and 1, index
                // 1 is flagged and index 2 passes; a blank fails parsing and -1 fails the range,
                // so both go on to the duplicate check.
                if (!((bool)row.Cells[chGroup.Index].Value))
                {
                    int v;
                    if (int.TryParse(row.Cells[chSortOrder.Index].Value.ToString(), out v) && v >= 0 && v <= groupHighestSortIndex)
                    {
                        if (errors.ContainsKey(row.Index) == false)
                        {
                            errors.Add(row.Index, string.Format(AdministrativeUIresources.Strings.ViewField + " {0}" + AdministrativeUIresources.Strings.ssortindexmustbegreaterthan + " {1}" + AdministrativeUIresources.Strings.Period,
                                                                      row.Cells[chName.Index].Value, groupHighestSortIndex));
                        }
                        continue;
                    }
                }
                else
                {
                    // Rule for grouped rows: they must have a sort index, so a null cell or the
                    // text -1 is flagged.
                    if (row.Cells[chSortOrder.Index].Value == null || row.Cells[chSortOrder.Index].Value.ToString() == "-1")
                    {
                        if (errors.ContainsKey(row.Index) == false)
                        {
                            errors.Add(row.Index, string.Format(AdministrativeUIresources.Strings.ViewField + " {0} " + AdministrativeUIresources.Strings.isgroupedandmusthavebothasortorderandsortdirection,
                                                                row.Cells[chName.Index].Value));
                        }
                        continue;
                    }
                }
                // Rule for all rows: two rows with the same group flag and the same sort index
                // text are both flagged with one shared message. Blank and -1 mean no index and
                // are never compared.
                if (row.Cells[chSortOrder.Index].Value != null
                    && !row.Cells[chSortOrder.Index].Value.ToString().Equals(string.Empty)
                    && !(row.Cells[chSortOrder.Index].Value.ToString().Equals("-1")))
                {
                    foreach (DataGridViewRow row2 in dgvSelected.Rows)
                    {
                        if (row.Index != row2.Index &&
                        row2.Cells[chSortOrder.Index].Value != null && !row2.Cells[chSortOrder.Index].Value.ToString().Equals(string.Empty) &&
                        !(row2.Cells[chSortOrder.Index].Value.ToString().Equals("-1")) &&
                        (bool)row.Cells[chGroup.Index].Value == (bool)row2.Cells[chGroup.Index].Value &&
                        row.Cells[chSortOrder.Index].Value.ToString().Equals(row2.Cells[chSortOrder.Index].Value.ToString()))
                        {
                            var message = String.Format(AdministrativeUIresources.Strings.Fields + " {0} " + AdministrativeUIresources.Strings.and + " {1} " + AdministrativeUIresources.Strings.havethesamesortindex, row.Cells[chName.Index].Value, row2.Cells[chName.Index].Value);
                            if (errors.ContainsKey(row.Index) == false)
                            {
                                errors.Add(row.Index, message);
                            }
                            if (errors.ContainsKey(row2.Index) == false)
                            {
                                errors.Add(row2.Index, message);
                            }
                        }
                    }
                }
            }
            // Each message goes on the sort index cell as error text and tooltip, and on the row,
            // where CheckRequiredInfo collects it.
            foreach (int index in errors.Keys)
            {
                dgvSelected[chSortOrder.Index, index].ErrorText = errors[index];
                dgvSelected[chSortOrder.Index, index].ToolTipText = errors[index];
                dgvSelected.Rows[index].ErrorText = errors[index];
            }

            // The fix button is offered only while errors exist.
            btnFixSortErrors.Enabled = errors.Count > 0;

            return errors.Count == 0;
        }

        #endregion Operations

        #region eventhandlers

        /// <summary>
        /// Handles the SelectedIndexChanged event of the comboBoxViewType control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void comboBoxViewType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Changing the type reloads the offered fields but leaves the grid's rows as they are.
            LoadViewFields();
        }

        /// <summary>
        /// Handles the Click event of the btnAdd control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            // The list allows at most one selection; with none, the user is asked to pick a field.
            if(lstAvailableFields.SelectedItems.Count == 1)
            {
                AddField((ACenterpointViewField) lstAvailableFields.SelectedItems[0].Tag);
            }
            else
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Pleaseselectafieldtoaddtotheview, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK,
                                MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Handles the Click event of the btnRemove control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnRemove_Click(object sender, EventArgs e)
        {
            DataGridViewCell selectedCell = null;
            try
            {
                // SelectedCells[0] throws when nothing is selected; the catch turns that into a
                // null cell, so the click does nothing.
                selectedCell = dgvSelected.SelectedCells[0];
            }
            catch(ArgumentOutOfRangeException) {}

            if(selectedCell != null)
            {
                DataGridViewRow row = dgvSelected.Rows[selectedCell.RowIndex];
                if(row != null)
                {
                    RemoveRow(row);
                }
            }
        }

        /// <summary>
        /// Handles the Click event of the btnMoveToTop control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnMoveToTop_Click(object sender, EventArgs e)
        {
            // The first selected cell gives the row to move and the column to reselect after the
            // move.
            DataGridViewCell selectedCell = dgvSelected.SelectedCells.Count > 0 ? dgvSelected.SelectedCells[0] : null;

            if(selectedCell == null)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Pleaseselectarowfirst, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            MoveRow(dgvSelected.Rows[selectedCell.RowIndex], 0, selectedCell.ColumnIndex);
        }

        /// <summary>
        /// Handles the Click event of the btnMoveUp control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnMoveUp_Click(object sender, EventArgs e)
        {
            DataGridViewCell selectedCell = dgvSelected.SelectedCells.Count > 0 ? dgvSelected.SelectedCells[0] : null;
            if(selectedCell == null)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Pleaseselectarowfirst, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // At the first row the target is -1, which is out of range, so MoveRow leaves the grid
            // unchanged.
            MoveRow(dgvSelected.Rows[selectedCell.RowIndex], selectedCell.RowIndex - 1, selectedCell.ColumnIndex);
        }

        /// <summary>
        /// Handles the Click event of the btnMoveDown control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnMoveDown_Click(object sender, EventArgs e)
        {
            DataGridViewCell selectedCell = dgvSelected.SelectedCells.Count > 0 ? dgvSelected.SelectedCells[0] : null;
            if(selectedCell == null)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Pleaseselectarowfirst, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // At the last row the target equals the row count, which MoveRow ignores.
            MoveRow(dgvSelected.Rows[selectedCell.RowIndex], selectedCell.RowIndex + 1, selectedCell.ColumnIndex);
        }

        /// <summary>
        /// Handles the Click event of the btnMoveToBottom control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnMoveToBottom_Click(object sender, EventArgs e)
        {
            DataGridViewCell selectedCell = dgvSelected.SelectedCells.Count > 0 ? dgvSelected.SelectedCells[0] : null;
            if(selectedCell == null)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.Pleaseselectarowfirst, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return;
            }
            // The target is the last index; once the row is removed that is past the end, so
            // MoveRow appends it.
            MoveRow(dgvSelected.Rows[selectedCell.RowIndex], dgvSelected.Rows.Count - 1, selectedCell.ColumnIndex);
        }

        /// <summary>
        /// Handles the Click event of the btnFixSortErrors control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void btnFixSortErrors_Click(object sender, EventArgs e)
        {
            // The view holds the grid's own field objects, so ResortFields renumbers them in place
            // and PopulateGrid redraws the same rows in unchanged order. Validation is not rerun
            // here, so no marks show until the next sort-related edit or OK.
            CenterpointView view = CreateView();
            ResortFields(view);
            PopulateGrid(view);
        }

        /// <summary>
        /// Handles the Click event of the buttonOK control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        private void buttonOK_Click(object sender, EventArgs e)
        {
            CenterpointView view = CreateView();
            view.ViewID = m_iViewID;
            // On failure a message has already been shown, and the dialog stays open with the grid
            // marks visible.
            if(CheckRequiredInfo(view))
            {
                // Reordering happens only in the view being saved; the grid keeps its order.
                MoveGroupsToTop(view);
                // The save returns an ID, and the default flag call uses that ID instead of the
                // view's own, which is 0 for a new definition.
                int id = m_oAppObject.RemoteDataAccessSQL.SaveCenterpointView(view.ConvertToCenterpointViewDB(false, false));
                if(checkBoxIsDefault.Checked)
                {
                    m_oAppObject.RemoteDataAccessSQL.SetCenterpointviewDefaultFlag(id, view.CenterpointViewType, true);
                }
                // Setting DialogResult closes the form when it is shown as a dialog; Cancel comes
                // from the designer's CancelButton.
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Puts the grouped fields first, each part keeping its order, so the saved view lists its
        /// group columns ahead of the others.
        /// </summary>
        private void MoveGroupsToTop(CenterpointView view)
        {
            // With fields A, grouped B, C and grouped D, the list becomes B, D, A, C.
            List<ACenterpointViewField> groups = view.Fields.FindAll(m => m.IsGroup);
            List<ACenterpointViewField> others = view.Fields.FindAll(m => !m.IsGroup);
            view.Fields.Clear();
            view.Fields.AddRange(groups);
            view.Fields.AddRange(others);
        }

        /// <summary>
        /// Returns one past the highest sort index among grouped or already sorted fields, or 0
        /// when there are none: indices 0 and 3 give 4. A grouped field with index -1 joins the
        /// list but cannot raise the maximum.
        /// </summary>
        private int GetNextAvailableSortIndex(CenterpointView view)
        {
            int index = 0;
            var tempList = new List<ACenterpointViewField>();
            tempList.AddRange(Array.FindAll(view.Fields.ToArray(), m => (m.IsGroup || m.DefaultSortIndex >= 0)));
            if (tempList.Count > 0)
            {
                tempList.Sort(delegate(ACenterpointViewField a, ACenterpointViewField b)
                {
                    return a.DefaultSortIndex.CompareTo(b.DefaultSortIndex);
                });
                index = tempList[tempList.Count - 1].DefaultSortIndex + 1;
            }

            return index;
        }

        /// <summary>
        /// Writes the field's direction text and raw index back to the cells; a -1 index is stored
        /// as the int and shown blank by CellFormatting.
        /// </summary>
        private void SetSortAndFilterColumns(DataGridViewRow row, ACenterpointViewField field)
        {
            row.Cells[chSortDirection.Index].Value = GetFieldSortDirection(field);
            row.Cells[chSortOrder.Index].Value = field.DefaultSortIndex;
        }

        /// <summary>
        /// Handles the CellEndEdit event of the dgvSelected control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="DataGridViewCellEventArgs" /> instance containing the event data.</param>
        private void dgvSelected_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            // Only rows at index 0 or above are handled.
            if(e.RowIndex >= 0)
            {
                // Built before the edit is applied, but it holds the same field objects, so
                // changes made to the field below are seen wherever the view is used afterwards.
                var view = CreateView();
                DataGridViewCell cell = dgvSelected.Rows[e.RowIndex].Cells[e.ColumnIndex];
                if(cell != null)
                {
                    ACenterpointViewField field = (ACenterpointViewField) dgvSelected.Rows[e.RowIndex].Tag;
                    if(e.ColumnIndex == chWidth.Index)
                    {
                        // A null cell counts as 0, and text that is not a number leaves width at 0
                        // through the caught FormatException, so both are accepted as width 0. A
                        // negative number is refused and the old width is restored.
                        int width = 0;
                        string widthString = "0";
                        if(cell.Value != null)
                        {
                            widthString = cell.Value.ToString();
                        }
                        try
                        {
                            width = Convert.ToInt32(widthString);
                        }
                        catch(FormatException) {}
                        if(width >= 0)
                        {
                            field.ColumnWidth = width;
                            cell.Value = width;
                        }
                        else
                        {
                            MessageBox.Show(AdministrativeUIresources.Strings.Pleaseinputavalidwidth, AdministrativeUIresources.Strings.SetupView, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            cell.Value = field.ColumnWidth.ToString();
                        }
                    }
                    else if(e.ColumnIndex == chGroup.Index)
                    {
                        // The check box cell's value becomes the field's group flag.
                        field.IsGroup = (bool) cell.Value;
                    }
                    else if(e.ColumnIndex == chSortOrder.Index)
                    {
                        if(cell.Value != null)
                        {
                            int tmp;
                            // Text that is not an integer leaves the field unchanged, and
                            // rewriting the cells further down puts its old index back.
                            if(int.TryParse(cell.Value.ToString(), out tmp))
                            {
                                field.DefaultSortIndex = tmp;
                                // -1 means not sorted, so the direction is cleared; any other
                                // index needs a direction and gets Ascending if it had none.
                                // Typing 3 on an unsorted field gives index 3, Asc.
                                if(tmp == -1)
                                {
                                    field.DefaultSortOrder = ACenterpointViewField.SortOrder.None;
                                }
                                else if(field.DefaultSortOrder == ACenterpointViewField.SortOrder.None)
                                {
                                    field.DefaultSortOrder = ACenterpointViewField.SortOrder.Ascending;
                                }
                            }
                        }
                        else
                        {
                            // Clearing the cell removes both the index and the direction.
                            field.DefaultSortIndex = -1;
                            field.DefaultSortOrder = ACenterpointViewField.SortOrder.None;
                        }
                    }
                    else if(e.ColumnIndex == chSortDirection.Index)
                    {
                        // Choosing Asc or Desc on an unsorted field also gives it the next free
                        // index; None clears the index as well.
                        switch(cell.Value.ToString())
                        {
                            case "Asc":
                                field.DefaultSortOrder = ACenterpointViewField.SortOrder.Ascending;
                                if(field.DefaultSortIndex == -1)
                                {
                                    field.DefaultSortIndex = GetNextAvailableSortIndex(view);
                                }
                                break;
                            case "Desc":
                                field.DefaultSortOrder = ACenterpointViewField.SortOrder.Descending;
                                if(field.DefaultSortIndex == -1)
                                {
                                    field.DefaultSortIndex = GetNextAvailableSortIndex(view);
                                }
                                break;
                            case "None":
                                field.DefaultSortOrder = ACenterpointViewField.SortOrder.None;
                                field.DefaultSortIndex = -1;
                                SetSortAndFilterColumns(dgvSelected.Rows[e.RowIndex], field);
                                break;
                        }
                    }
                    // Cells are rewritten from the field after every edit, so the grid always
                    // shows the values the field actually holds.
                    SetSortAndFilterColumns(dgvSelected.Rows[e.RowIndex], field);
                    // Only sort-related columns rerun validation; a width change cannot affect
                    // sort errors.
                    if(e.ColumnIndex == chSortOrder.Index || e.ColumnIndex == chGroup.Index || e.ColumnIndex == chSortDirection.Index)
                    {
                        ValidateSortIndices(view);
                    }
                }
            }
        }

        private void dgvSelected_DragDrop(object sender, DragEventArgs e)
        {
            //check to see whether the user is using the project set up group addition or moving an existing field
            if(comboBoxViewType.SelectedItem != null && (CenterpointViewTypes) comboBoxViewType.SelectedItem == CenterpointViewTypes.ProjectGrid)
            {
                // A field dragged from the available list arrives as the field object itself and
                // is added as the Add button would add it, duplicate check included. This is
                // accepted only while the type is ProjectGrid.
                if(e.Data.GetDataPresent(typeof(CenterPointViewFieldProjectGrid)))
                {
                    var field = (CenterPointViewFieldProjectGrid) e.Data.GetData(typeof(CenterPointViewFieldProjectGrid));
                    if(field != null)
                    {
                        AddField(field);
                        return;
                    }
                }
            }

            //support moving an existing field
            if(e.Data.GetDataPresent(typeof(DataGridViewRow)))
            {
                // A row dragged within the grid moves to the row under the drop point; the drop
                // position comes in screen coordinates, hence the conversion before hit-testing.
                var dragRow = (DataGridViewRow) e.Data.GetData(typeof(DataGridViewRow));
                Point clientPoint = dgvSelected.PointToClient(new Point(e.X, e.Y));
                DataGridView.HitTestInfo hit = dgvSelected.HitTest(clientPoint.X, clientPoint.Y);
                // Dropping outside any row, or on the dragged row itself, does nothing. Column 2
                // is the sort index column, whose cell is selected after the move.
                if(hit.RowIndex >= 0 && hit.RowIndex != dragRow.Index)
                {
                    MoveRow(dragRow, hit.RowIndex, 2);
                }
            }
        }

        private void dgvSelected_DragEnter(object sender, DragEventArgs e)
        {
            // Any drag over the grid is shown as a move; DragDrop decides what the data is.
            e.Effect = DragDropEffects.Move;
        }

        private void dgvSelected_DragOver(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        private void dgvSelected_MouseDown(object sender, MouseEventArgs e)
        {
            // Get the index of the item the mouse is below.
            int rowIndex = dgvSelected.HitTest(e.X, e.Y).RowIndex;
            if(e.Button == MouseButtons.Left)
            {
                // HitTest gives -1 when the press is not on a row; this index is what MouseMove
                // later drags.
                m_iDragRowIndex = rowIndex;
                if(m_iDragRowIndex >= 0)
                {
                    // Remember the point where the mouse down occurred.
                    // The DragSize indicates the size that the mouse can move
                    // before a drag event should be started.                
                    Size dragSize = SystemInformation.DragSize;

                    // Create a rectangle using the DragSize, with the mouse position being
                    // at the center of the rectangle.
                    m_dragBox = new Rectangle(new Point(e.X - (dragSize.Width / 2),
                                                      e.Y - (dragSize.Height / 2)), dragSize);
                }
                else
                {
                    // Reset the rectangle if the mouse is not over a row in the grid.
                    m_dragBox = Rectangle.Empty;
                }
            }
            else if(e.Button == MouseButtons.Right && rowIndex >= 0)
            {
                // A right press on a row selects its sort index cell (column 2), so the row under
                // the pointer becomes the selected one.
                dgvSelected.Rows[rowIndex].Cells[2].Selected = true;
            }
        }

        private void dgvSelected_MouseMove(object sender, MouseEventArgs e)
        {
            // A drag starts only after a left press on a row, once the pointer leaves the box
            // around the press point; the empty box set for presses outside rows blocks it.
            if(e.Button == MouseButtons.Left && m_dragBox != Rectangle.Empty && !m_dragBox.Contains(e.X, e.Y))
            {
                // Proceed with the drag and drop, passing in the grid row.                    
                dgvSelected.DoDragDrop(dgvSelected.Rows[m_iDragRowIndex], DragDropEffects.Move);
            }
        }

        private void dgvSelected_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // The sort index cell always displays the field's own index rather than the stored
            // cell value, with any negative index shown blank.
            if (e.ColumnIndex == chSortOrder.Index)
            {
                ACenterpointViewField field = ((ACenterpointViewField)dgvSelected.Rows[e.RowIndex].Tag);
                if (field.DefaultSortIndex >= 0)
                {
                    e.Value = field.DefaultSortIndex;
                }
                else
                {
                    e.Value = "";
                }
            }
        }

        private void dgvSelected_SortCompare(object sender, DataGridViewSortCompareEventArgs e)
        {
            // Cells in one column can hold different types, such as the blank string from AddField
            // and the int written by SetSortAndFilterColumns. Those pairs are compared as text, so
            // a blank sorts before 3; same-type pairs keep the grid's own comparison.
            if (e.CellValue1.GetType() != e.CellValue2.GetType())
            {
                e.SortResult = e.CellValue1.ToString().CompareTo(e.CellValue2.ToString());
                e.Handled = true;
            }
        }

        /// <summary>
        /// Reacts only to clicks in the group check box column.
        /// </summary>
        private void dgvSelected_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.ColumnIndex == chGroup.Index )
            {
                // this is added because if the users selects a cell which is in edit mode then
                // the value of the cell will be set to the event handle and validate sort 
                // indices will attempt to revalidate the order of the fields for the given
                // sort order and that is not what they wanted to do if working in the grouped 
                // column 
                dgvSelected.EndEdit();

                //the check box is a little odd. It needs to be validated every time the isgroup checkbox is 
                // called
                ValidateSortIndices(CreateView());

            }
        }

        /// <summary>
        /// The drag carries the list item's field object, which the grid's DragDrop adds as a new
        /// row.
        /// </summary>
        private void lstAvailableFields_ItemDrag(object sender, ItemDragEventArgs e)
        {
            //adding the item drag event for the list view. This will initially support columns being added with a shortcut
            if(e.Item != null)
            {
                var item = (ListViewItem)e.Item;

                if(item != null && item.Tag != null)
                {
                    var view = (ACenterpointViewField) item.Tag;

                    if (view != null)
                    {
                        DoDragDrop(view, DragDropEffects.Move);
                    }
                }
            }
        }

        /// <summary>
        /// Dropping a grid row onto the available list removes it from the grid, the drag
        /// counterpart of the Remove button.
        /// </summary>
        private void lstAvailableFields_DragDrop(object sender, DragEventArgs e)
        {
            //support moving an existing column to the left
            if (e.Data.GetDataPresent(typeof(DataGridViewRow)))
            {
                var dragRow = (DataGridViewRow)e.Data.GetData(typeof(DataGridViewRow));

                if (dragRow != null)
                {
                    RemoveRow(dragRow);
                }
            }
        }

        private void lstAvailableFields_DragEnter(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        #endregion eventhandlers

        #region Fields

        /// <summary>
        /// Created in the constructor and pointed at the help file and topic below.
        /// </summary>
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic path opened by the Help button and F1.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Home_Screen/Create_Views_to_Use_in_the_Project_View.htm";

        /// <summary>
        ///   Object representing the application. </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        ///   ViewID for the current view. </summary>
        private int m_iViewID;

        /// <summary>
        /// TO SUPPORT DRAG AND DROP 
        /// The size of a rectangular area into which the mouse can move without triggering a drag-and-drop operation.
        /// </summary>
        private Rectangle m_dragBox;
        /// <summary>
        /// Row under the last left press, -1 when the press was off the rows; MouseMove drags this
        /// row.
        /// </summary>
        private int m_iDragRowIndex;

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Holds the context menu and tooltip, so Dispose releases them.
        /// </summary>
        private IContainer components;
        private Button btnRemove;
        private Button btnAdd;
        private GroupBox grpAvailable;
        private Button btnMoveUp;
        private TextBox textBoxDescription;
        private Button btnMoveDown;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private ToolStripMenuItem mnuFilter;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private ComboBox comboBoxViewType;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private Label label2;
        private Label label6;
        private Label label1;
        private ToolStripMenuItem mnuMoveToBottom;
        /// <summary>
        /// Enabled by ValidateSortIndices while errors exist and disabled by PopulateGrid.
        /// </summary>
        private Button btnFixSortErrors;
        private ToolTip ttInformation;
        private GroupBox groupBox1;
        private Button btnMoveToBottom;
        private Button btnMoveToTop;
        /// <summary>
        /// Columns are name, width, sort index, sort direction and group at indices 0 to 4; code
        /// that uses index 2 means the sort index column.
        /// </summary>
        private DataGridView dgvSelected;
        private ContextMenuStrip cmsFields;
        private ToolStripMenuItem mnuMoveToTop;
        private ToolStripMenuItem mnuMoveUp;
        private ToolStripMenuItem mnuMoveDown;
        private Button buttonCancel;
        private Button buttonOK;
        private TextBox textBoxName;
        private CheckBox checkBoxIsDefault;
        private ListView lstAvailableFields;
        private ColumnHeader columnHeaderAvailableFieldName;
        private CheckBox checkBoxGroupChildren;
        private DataGridViewTextBoxColumn chName;
        private DataGridViewTextBoxColumn chWidth;
        private DataGridViewTextBoxColumn chSortOrder;
        /// <summary>
        /// Its items Asc, Desc and None are the texts GetFieldSortDirection produces and
        /// CellEndEdit matches.
        /// </summary>
        private DataGridViewComboBoxColumn chSortDirection;
        private DataGridViewCheckBoxColumn chGroup;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The container is released only when disposing managed resources; base cleanup always
            // runs.
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates every control, applies layout and text from the form's resources, and wires the
        /// event handlers used above. The grid disallows user-added and user-deleted rows, allows
        /// one full-row selection and starts editing on entry.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SetupCenterpointView));
            this.btnRemove = new Button();
            this.btnAdd = new Button();
            this.grpAvailable = new GroupBox();
            this.lstAvailableFields = new ListView();
            this.columnHeaderAvailableFieldName = new ColumnHeader();
            this.btnMoveUp = new Button();
            this.textBoxDescription = new TextBox();
            this.btnMoveDown = new Button();
            this.mnuFilter = new ToolStripMenuItem();
            this.comboBoxViewType = new ComboBox();
            this.label2 = new Label();
            this.label6 = new Label();
            this.label1 = new Label();
            this.mnuMoveToBottom = new ToolStripMenuItem();
            this.btnFixSortErrors = new Button();
            this.groupBox1 = new GroupBox();
            this.btnMoveToBottom = new Button();
            this.btnMoveToTop = new Button();
            this.dgvSelected = new DataGridView();
            this.cmsFields = new ContextMenuStrip(this.components);
            this.mnuMoveToTop = new ToolStripMenuItem();
            this.mnuMoveUp = new ToolStripMenuItem();
            this.mnuMoveDown = new ToolStripMenuItem();
            this.buttonCancel = new Button();
            this.buttonOK = new Button();
            this.textBoxName = new TextBox();
            this.ttInformation = new ToolTip(this.components);
            this.checkBoxIsDefault = new CheckBox();
            this.dataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new DataGridViewTextBoxColumn();
            this.checkBoxGroupChildren = new CheckBox();
            this.chName = new DataGridViewTextBoxColumn();
            this.chWidth = new DataGridViewTextBoxColumn();
            this.chSortOrder = new DataGridViewTextBoxColumn();
            this.chSortDirection = new DataGridViewComboBoxColumn();
            this.chGroup = new DataGridViewCheckBoxColumn();
            this.grpAvailable.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((ISupportInitialize)(this.dgvSelected)).BeginInit();
            this.cmsFields.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Name = "btnRemove";
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new EventHandler(this.btnRemove_Click);
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new EventHandler(this.btnAdd_Click);
            // 
            // grpAvailable
            // 
            resources.ApplyResources(this.grpAvailable, "grpAvailable");
            this.grpAvailable.Controls.Add(this.lstAvailableFields);
            this.grpAvailable.Name = "grpAvailable";
            this.grpAvailable.TabStop = false;
            // 
            // lstAvailableFields
            // 
            this.lstAvailableFields.AllowDrop = true;
            this.lstAvailableFields.Columns.AddRange(new ColumnHeader[] {
            this.columnHeaderAvailableFieldName});
            resources.ApplyResources(this.lstAvailableFields, "lstAvailableFields");
            this.lstAvailableFields.FullRowSelect = true;
            this.lstAvailableFields.HideSelection = false;
            this.lstAvailableFields.MultiSelect = false;
            this.lstAvailableFields.Name = "lstAvailableFields";
            this.lstAvailableFields.UseCompatibleStateImageBehavior = false;
            this.lstAvailableFields.View = View.Details;
            this.lstAvailableFields.ItemDrag += new ItemDragEventHandler(this.lstAvailableFields_ItemDrag);
            this.lstAvailableFields.DragDrop += new DragEventHandler(this.lstAvailableFields_DragDrop);
            this.lstAvailableFields.DragEnter += new DragEventHandler(this.lstAvailableFields_DragEnter);
            // 
            // columnHeaderAvailableFieldName
            // 
            resources.ApplyResources(this.columnHeaderAvailableFieldName, "columnHeaderAvailableFieldName");
            // 
            // btnMoveUp
            // 
            resources.ApplyResources(this.btnMoveUp, "btnMoveUp");
            this.btnMoveUp.Name = "btnMoveUp";
            this.btnMoveUp.Click += new EventHandler(this.btnMoveUp_Click);
            // 
            // textBoxDescription
            // 
            resources.ApplyResources(this.textBoxDescription, "textBoxDescription");
            this.textBoxDescription.Name = "textBoxDescription";
            // 
            // btnMoveDown
            // 
            resources.ApplyResources(this.btnMoveDown, "btnMoveDown");
            this.btnMoveDown.Name = "btnMoveDown";
            this.btnMoveDown.Click += new EventHandler(this.btnMoveDown_Click);
            // 
            // mnuFilter
            // 
            this.mnuFilter.Name = "mnuFilter";
            resources.ApplyResources(this.mnuFilter, "mnuFilter");
            // 
            // comboBoxViewType
            // 
            this.comboBoxViewType.DropDownStyle = ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.comboBoxViewType, "comboBoxViewType");
            this.comboBoxViewType.Name = "comboBoxViewType";
            this.comboBoxViewType.SelectedIndexChanged += new EventHandler(this.comboBoxViewType_SelectedIndexChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // mnuMoveToBottom
            // 
            this.mnuMoveToBottom.Name = "mnuMoveToBottom";
            resources.ApplyResources(this.mnuMoveToBottom, "mnuMoveToBottom");
            // 
            // btnFixSortErrors
            // 
            resources.ApplyResources(this.btnFixSortErrors, "btnFixSortErrors");
            this.btnFixSortErrors.Name = "btnFixSortErrors";
            this.ttInformation.SetToolTip(this.btnFixSortErrors, resources.GetString("btnFixSortErrors.ToolTip"));
            this.btnFixSortErrors.Click += new EventHandler(this.btnFixSortErrors_Click);
            // 
            // groupBox1
            // 
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Controls.Add(this.btnFixSortErrors);
            this.groupBox1.Controls.Add(this.btnMoveToBottom);
            this.groupBox1.Controls.Add(this.btnMoveToTop);
            this.groupBox1.Controls.Add(this.dgvSelected);
            this.groupBox1.Controls.Add(this.btnMoveDown);
            this.groupBox1.Controls.Add(this.btnMoveUp);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // btnMoveToBottom
            // 
            resources.ApplyResources(this.btnMoveToBottom, "btnMoveToBottom");
            this.btnMoveToBottom.Name = "btnMoveToBottom";
            this.btnMoveToBottom.Click += new EventHandler(this.btnMoveToBottom_Click);
            // 
            // btnMoveToTop
            // 
            resources.ApplyResources(this.btnMoveToTop, "btnMoveToTop");
            this.btnMoveToTop.Name = "btnMoveToTop";
            this.btnMoveToTop.Click += new EventHandler(this.btnMoveToTop_Click);
            // 
            // dgvSelected
            // 
            this.dgvSelected.AllowDrop = true;
            this.dgvSelected.AllowUserToAddRows = false;
            this.dgvSelected.AllowUserToDeleteRows = false;
            this.dgvSelected.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvSelected, "dgvSelected");
            this.dgvSelected.BackgroundColor = SystemColors.Window;
            this.dgvSelected.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvSelected.Columns.AddRange(new DataGridViewColumn[] {
            this.chName,
            this.chWidth,
            this.chSortOrder,
            this.chSortDirection,
            this.chGroup});
            this.dgvSelected.ContextMenuStrip = this.cmsFields;
            this.dgvSelected.EditMode = DataGridViewEditMode.EditOnEnter;
            this.dgvSelected.MultiSelect = false;
            this.dgvSelected.Name = "dgvSelected";
            this.dgvSelected.RowHeadersVisible = false;
            this.dgvSelected.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvSelected.CellContentClick += new DataGridViewCellEventHandler(this.dgvSelected_CellContentClick);
            this.dgvSelected.CellEndEdit += new DataGridViewCellEventHandler(this.dgvSelected_CellEndEdit);
            this.dgvSelected.CellFormatting += new DataGridViewCellFormattingEventHandler(this.dgvSelected_CellFormatting);
            this.dgvSelected.SortCompare += new DataGridViewSortCompareEventHandler(this.dgvSelected_SortCompare);
            this.dgvSelected.DragDrop += new DragEventHandler(this.dgvSelected_DragDrop);
            this.dgvSelected.DragEnter += new DragEventHandler(this.dgvSelected_DragEnter);
            this.dgvSelected.DragOver += new DragEventHandler(this.dgvSelected_DragOver);
            this.dgvSelected.MouseDown += new MouseEventHandler(this.dgvSelected_MouseDown);
            this.dgvSelected.MouseMove += new MouseEventHandler(this.dgvSelected_MouseMove);
            // 
            // cmsFields
            // 
            this.cmsFields.Items.AddRange(new ToolStripItem[] {
            this.mnuMoveToTop,
            this.mnuMoveUp,
            this.mnuMoveDown,
            this.mnuMoveToBottom,
            this.mnuFilter});
            this.cmsFields.Name = "cmsFields";
            resources.ApplyResources(this.cmsFields, "cmsFields");
            // 
            // mnuMoveToTop
            // 
            this.mnuMoveToTop.Name = "mnuMoveToTop";
            resources.ApplyResources(this.mnuMoveToTop, "mnuMoveToTop");
            // 
            // mnuMoveUp
            // 
            this.mnuMoveUp.Name = "mnuMoveUp";
            resources.ApplyResources(this.mnuMoveUp, "mnuMoveUp");
            // 
            // mnuMoveDown
            // 
            this.mnuMoveDown.Name = "mnuMoveDown";
            resources.ApplyResources(this.mnuMoveDown, "mnuMoveDown");
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            // 
            // buttonOK
            // 
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.buttonOK.Click += new EventHandler(this.buttonOK_Click);
            // 
            // textBoxName
            // 
            resources.ApplyResources(this.textBoxName, "textBoxName");
            this.textBoxName.Name = "textBoxName";
            // 
            // checkBoxIsDefault
            // 
            resources.ApplyResources(this.checkBoxIsDefault, "checkBoxIsDefault");
            this.checkBoxIsDefault.Name = "checkBoxIsDefault";
            this.checkBoxIsDefault.UseVisualStyleBackColor = true;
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
            this.dataGridViewTextBoxColumn3.Resizable = DataGridViewTriState.True;
            // 
            // dataGridViewTextBoxColumn4
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            this.dataGridViewTextBoxColumn4.Resizable = DataGridViewTriState.True;
            // 
            // dataGridViewTextBoxColumn5
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // checkBoxGroupChildren
            // 
            resources.ApplyResources(this.checkBoxGroupChildren, "checkBoxGroupChildren");
            this.checkBoxGroupChildren.Checked = true;
            this.checkBoxGroupChildren.CheckState = CheckState.Checked;
            this.checkBoxGroupChildren.Name = "checkBoxGroupChildren";
            this.checkBoxGroupChildren.UseVisualStyleBackColor = true;
            // 
            // chName
            // 
            resources.ApplyResources(this.chName, "chName");
            this.chName.Name = "chName";
            this.chName.ReadOnly = true;
            // 
            // chWidth
            // 
            resources.ApplyResources(this.chWidth, "chWidth");
            this.chWidth.Name = "chWidth";
            // 
            // chSortOrder
            // 
            resources.ApplyResources(this.chSortOrder, "chSortOrder");
            this.chSortOrder.Name = "chSortOrder";
            this.chSortOrder.Resizable = DataGridViewTriState.True;
            // 
            // chSortDirection
            // 
            this.chSortDirection.FlatStyle = FlatStyle.Flat;
            resources.ApplyResources(this.chSortDirection, "chSortDirection");
            this.chSortDirection.Items.AddRange(new object[] {
            "Asc",
            "Desc",
            "None"});
            this.chSortDirection.Name = "chSortDirection";
            // 
            // chGroup
            // 
            resources.ApplyResources(this.chGroup, "chGroup");
            this.chGroup.Name = "chGroup";
            this.chGroup.SortMode = DataGridViewColumnSortMode.Automatic;
            // 
            // SetupCenterpointView
            // 
            this.AcceptButton = this.buttonOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.checkBoxGroupChildren);
            this.Controls.Add(this.checkBoxIsDefault);
            this.Controls.Add(this.btnRemove);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.grpAvailable);
            this.Controls.Add(this.textBoxDescription);
            this.Controls.Add(this.comboBoxViewType);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.textBoxName);
            this.Name = "SetupCenterpointView";
            this.grpAvailable.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            ((ISupportInitialize)(this.dgvSelected)).EndInit();
            this.cmsFields.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
