// EditTrainingArea, opened by EditTrainingModule's add and edit, one level above EditTrainingGroup beside it: the
// dialog that names a training area and lists, orders, enables and disables its groups (each edited with
// EditTrainingGroup). Save stores the area (so a new one gets its custom ID) and keeps the dialog open; Accept stores
// and closes.
using System;
using System.Windows.Forms;
using ZALDETIA.AdministrativeUI.Properties;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    /// Each row in lvGroups stands for one TrainingGroup held in its Tag. The row's position is the
    /// group's sort order, and its colour is the group's status: the list's own ForeColor means
    /// active.
    /// </summary>
    public class EditTrainingArea : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly TrainingArea m_oArea;
        private readonly TextBox txtName = new TextBox { Width = 260 };
        private readonly ListView lvGroups = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false, MultiSelect = false, Width = 340, Height = 220 };
        private readonly GroupBox gbxGroups = new GroupBox { AutoSize = true };
        /// <summary>
        /// The image shows what the next click does: delete (make inactive) or enable.
        /// </summary>
        private readonly Button btnRemove = new Button { Width = 28, Image = Resources.XPDelete };
        private readonly Button btnSave = new Button { Text = "Save" };
        private readonly Button btnAccept = new Button { Text = "OK" };
        /// <summary>
        /// Shows the required-name message next to txtName.
        /// </summary>
        private readonly ErrorProvider errorProviderArea = new ErrorProvider();

        public EditTrainingArea(clsApplicationObject AppObject, TrainingArea Area)
        {
            m_oAppObject = AppObject;
            m_oArea = Area;
            Text = AdministrativeUIresources.Strings.Name;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = ShowInTaskbar = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            // Enabled only when AreaID is non-zero. Clicking it puts the area's Name back into the
            // box, replacing the custom name.
            var btnRefresh = new Button { Text = "...", Width = 28, Enabled = Area.AreaID != 0 };
            btnRefresh.Click += (s, e) => txtName.Text = m_oArea.Name;
            var nameRow = new FlowLayoutPanel { AutoSize = true };
            nameRow.Controls.Add(new Label { Text = AdministrativeUIresources.Strings.Name, AutoSize = true, Anchor = AnchorStyles.Left });
            nameRow.Controls.Add(txtName);
            nameRow.Controls.Add(btnRefresh);

            lvGroups.Columns.Add(AdministrativeUIresources.Strings.Name, 320);
            lvGroups.MouseDoubleClick += (s, e) => EditItem();
            // Keeps the remove or enable image in step with the status of the newly selected row.
            lvGroups.SelectedIndexChanged += (s, e) =>
            {
                if (lvGroups.SelectedItems.Count > 0)
                    btnRemove.Image = lvGroups.SelectedItems[0].ForeColor == lvGroups.ForeColor ? Resources.XPDelete : Resources.XPEnable;
            };
            var btnAdd = new Button { Text = "+", Width = 28 };
            var btnEdit = new Button { Text = "...", Width = 28 };
            var btnUp = new Button { Text = "^", Width = 28 };
            var btnDown = new Button { Text = "v", Width = 28 };
            btnAdd.Click += (s, e) => AddGroup();
            btnEdit.Click += (s, e) => EditItem();
            // Moving rows changes their indices, and SaveData stores those indices as sort orders.
            btnUp.Click += (s, e) => TrainingHelper.MoveListViewItem(lvGroups, true);
            btnDown.Click += (s, e) => TrainingHelper.MoveListViewItem(lvGroups, false);
            btnRemove.Click += btnRemove_Click;
            var groupButtons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown };
            groupButtons.Controls.AddRange(new Control[] { btnAdd, btnEdit, btnUp, btnDown, btnRemove });
            var groupsRow = new FlowLayoutPanel { AutoSize = true, Dock = DockStyle.Fill };
            groupsRow.Controls.Add(lvGroups);
            groupsRow.Controls.Add(groupButtons);
            gbxGroups.Controls.Add(groupsRow);

            var btnCancel = new Button { Text = AdministrativeUIresources.Strings.Cancel, DialogResult = DialogResult.Cancel };
            // Save and OK share one handler, which tells them apart by sender.
            btnSave.Click += btnAccept_Click;
            btnAccept.Click += btnAccept_Click;
            var buttons = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Fill };
            // With right-to-left flow, Cancel is rightmost, then OK, then Save.
            buttons.Controls.AddRange(new Control[] { btnCancel, btnAccept, btnSave });

            var layout = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown, Padding = new Padding(8) };
            layout.Controls.AddRange(new Control[] { nameRow, gbxGroups, buttons });
            Controls.Add(layout);
            CancelButton = btnCancel;
            // Groups are loaded from the server when the form loads, not in the constructor.
            Load += (s, e) => Initialize();
        }

        /// <summary>True once anything was stored, even if the dialog is then cancelled.</summary>
        public bool Dirty
        {
            get;
            private set;
        }

        /// <summary>A new area (neither ID) gets an empty group list and no groups panel until it is saved.</summary>
        private void Initialize()
        {
            Dirty = false;
            txtName.Text = m_oArea.CustomName;
            if ((m_oArea.AreaID == 0) && (m_oArea.CustomAreaID == 0))
            {
                gbxGroups.Enabled = false;
                m_oArea.Groups = new TrainingGroupList();
                return;
            }
            // Groups are fetched only when the area has none yet. They are then cached on the area
            // object, so reopening the dialog reuses them.
            if (m_oArea.Groups == null)
            {
                m_oArea.Groups = m_oAppObject.RemoteDataAccessSQL.GetTrainingGroups(m_oArea.AreaID, m_oArea.CustomAreaID);
            }
            // The groups are sorted, then listed in that order inside BeginUpdate and EndUpdate,
            // which avoids redrawing for each row.
            m_oArea.Groups.Sort();
            lvGroups.BeginUpdate();
            lvGroups.Items.Clear();
            foreach (TrainingGroup group in m_oArea.Groups)
            {
                AddListViewItem(group);
            }
            lvGroups.EndUpdate();
        }

        private void AddListViewItem(TrainingGroup Group)
        {
            // UpdateListViewItemStatus sets the row's look from the group's status, and Tag links
            // the row back to the group.
            ListViewItem oItem = new ListViewItem(Group.CustomName);
            TrainingHelper.UpdateListViewItemStatus(lvGroups, oItem, Group.CustomStatus);
            oItem.Tag = Group;
            lvGroups.Items.Add(oItem);
        }

        /// <summary>Stores the area, then each group whose place or status changed (row index = sort order, colour = status).</summary>
        private void SaveData()
        {
            m_oArea.CustomName = txtName.Text.Trim();
            // The area is stored first. The returned ID gives a new area its custom ID before its
            // groups are stored against m_oArea.AreaID and CustomAreaID.
            m_oArea.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingArea(m_oArea.Customization));
            // Rows whose index and status are unchanged are skipped. Moving the row at index 2 up
            // to 1 changes two indices, so both groups are stored.
            for (int i = lvGroups.Items.Count - 1; i >= 0; i--)
            {
                TrainingStatus oStatus = (lvGroups.Items[i].ForeColor == lvGroups.ForeColor) ? TrainingStatus.Active : TrainingStatus.Inactive;
                TrainingGroup oGroup = (TrainingGroup)lvGroups.Items[i].Tag;
                if ((oGroup.CustomSortOrder != i) || (oGroup.CustomStatus != oStatus))
                {
                    // The row text is copied back too. EditItem keeps it equal to the group's
                    // custom name.
                    oGroup.CustomName = lvGroups.Items[i].Text;
                    oGroup.CustomSortOrder = i;
                    oGroup.CustomStatus = oStatus;
                    oGroup.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingGroup(m_oArea.AreaID, m_oArea.CustomAreaID, oGroup.Customization));
                }
            }
            // Set even when no group changed, because the area itself was stored.
            Dirty = true;
        }

        /// <summary>
        /// The group panel stays disabled until a new area is saved, so Groups is already a list by
        /// the time this runs.
        /// </summary>
        private void AddGroup()
        {
            TrainingGroup oNewGroup = new TrainingGroup();
            EditTrainingGroup oEdit = new EditTrainingGroup(m_oAppObject, m_oArea, oNewGroup);
            oEdit.Icon = Icon;
            // The group is listed only if the child dialog stored it, shown by CustomGroupID > 0.
            // It goes at the end, selected, and its index is stored as its sort order on the next
            // save.
            if (((oEdit.ShowDialog(this) == DialogResult.OK) || oEdit.Dirty) && (oNewGroup.CustomGroupID > 0))
            {
                m_oArea.Groups.Add(oNewGroup);
                AddListViewItem(oNewGroup);
                lvGroups.Items[lvGroups.Items.Count - 1].Selected = true;
            }
        }

        /// <summary>
        /// The child dialog edits the group object in place. Afterwards only the row text is
        /// refreshed; status and position stay as they are.
        /// </summary>
        private void EditItem()
        {
            if ((lvGroups.SelectedItems.Count > 0) && (lvGroups.SelectedItems[0].Tag != null))
            {
                TrainingGroup oGroup = (TrainingGroup)lvGroups.SelectedItems[0].Tag;
                EditTrainingGroup oEdit = new EditTrainingGroup(m_oAppObject, m_oArea, oGroup);
                oEdit.Icon = Icon;
                if ((oEdit.ShowDialog(this) == DialogResult.OK) || oEdit.Dirty)
                {
                    lvGroups.SelectedItems[0].Text = oGroup.CustomName;
                }
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            errorProviderArea.Clear();
            // The check compares the untrimmed text with empty, while SaveData stores the trimmed
            // name.
            if (txtName.Text == string.Empty)
            {
                errorProviderArea.SetError(txtName, AdministrativeUIresources.Strings.ANameIsRequired);
                return;
            }
            SaveData();
            // OK closes the dialog. Save keeps it open and enables the groups panel, which a new
            // area needs once its first save has given it an ID.
            if (sender == btnAccept)
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                gbxGroups.Enabled = true;
            }
        }

        /// <summary>Toggles the selected group between active and inactive; nothing is deleted.</summary>
        private void btnRemove_Click(object sender, EventArgs e)
        {
            if (lvGroups.SelectedItems.Count > 0)
            {
                // The selected row counts as active when its colour equals the list's ForeColor.
                bool active = lvGroups.SelectedItems[0].ForeColor == lvGroups.ForeColor;
                TrainingHelper.UpdateListViewItemStatus(lvGroups, lvGroups.SelectedItems[0], active ? TrainingStatus.Inactive : TrainingStatus.Active);
                // The image now offers the opposite action for the next click.
                btnRemove.Image = active ? Resources.XPEnable : Resources.XPDelete;
            }
        }
    }
}
