/*
 * Lets the user rename a training group and reorder, add, edit and deactivate its links, then
 * writes the changes through the application object's remote data access. On load, Initialize
 * either gives a group with no IDs a fresh empty link list and keeps the links panel disabled, or
 * fetches any missing links and fills the list view through LoadGroup and AddListViewItem. Each
 * list item carries its TrainingLink in Tag, and its active or inactive status is read back from
 * its ForeColor, which btnRemove, the selection handler and SaveData all test. SaveData stores the
 * group, then every link whose position or status changed, and sets Dirty for the caller.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using System.Collections.Generic;
using ZALDETIA.AdministrativeUI.Properties;

namespace ZALDETIA.AdministrativeUI
{
    public class EditTrainingGroup : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Creating_Customized_Training.htm";
        /// <summary>
        /// Passed in by the caller; its RemoteDataAccessSQL performs every load and save in this
        /// form, and it is handed on to each EditTrainingLink opened from here.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Only AreaID and CustomAreaID are read from the area, as keys when the group is saved.
        /// </summary>
        private TrainingArea m_oArea;
        /// <summary>
        /// Group being edited; this form assigns its CustomName and Links directly.
        /// </summary>
        private TrainingGroup m_oGroup;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.ToolTip ttpTraining;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.ErrorProvider errorProviderArea;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.GroupBox gbxLinks;
        private System.Windows.Forms.ListView lvLinks;
        private System.Windows.Forms.Button btnMoveDown;
        private System.Windows.Forms.Button btnMoveUp;
        private System.Windows.Forms.MenuStrip mnuOptions;
        private System.Windows.Forms.ToolStripMenuItem tsmiAdd;
        private System.Windows.Forms.ToolStripMenuItem tsmiEdit;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnRemove;
        private System.Windows.Forms.ColumnHeader colName;

        /// <summary>
        /// Stores the arguments only; nothing is read from them until the Load event runs
        /// Initialize. The help provider opens HELP_FILE_TOPIC in HELP_FILE_NAME when help is asked
        /// for on this form.
        /// </summary>
        public EditTrainingGroup(ApplicationObject.clsApplicationObject AppObject, TrainingArea Area, TrainingGroup Group)
        {
            InitializeComponent();

            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = AppObject;
            m_oArea = Area;
            m_oGroup = Group;
        }

        /// <summary>
        /// Returns true if a change has been made
        /// </summary>
        public bool Dirty
        {
            // Reset to false by Initialize and set to true by each SaveData, so it stays true
            // after a Save click even if the form is then closed with Cancel.
            get;
            private set;
        }

        private void EditTrainingGroup_Load(object sender, EventArgs e)
        {
            Initialize();
        }

        private void Initialize()
        {
            this.Dirty = false;

            // Refresh restores the group's base Name, so it is offered only when GroupID is
            // non-zero.
            btnRefresh.Enabled = ((m_oGroup.GroupID != 0));

            // Both IDs zero means the group has not been saved yet; links cannot be added until a
            // Save click re-enables gbxLinks in btnAccept_Click.
            if ((m_oGroup.GroupID == 0) && (m_oGroup.CustomGroupID == 0))
            {
                gbxLinks.Enabled = false;
                m_oGroup.Links = new TrainingLinkList();
            }
            else
            {
                // Links already on the group are reused, so the remote fetch happens only while
                // Links is null.
                if (m_oGroup.Links == null)
                {
                    m_oGroup.Links = m_oAppObject.RemoteDataAccessSQL.GetTrainingLinks(m_oGroup.GroupID, m_oGroup.CustomGroupID);
                }
                LoadGroup();
            }
        }

        private void LoadGroup()
        {
            txtName.Text = m_oGroup.CustomName;
            // Sorting fixes the display order before items are added; SaveData later takes
            // CustomSortOrder from the list position, not from this list.
            m_oGroup.Links.Sort();

            lvLinks.BeginUpdate();
            lvLinks.Items.Clear();
            foreach (TrainingLink item in m_oGroup.Links)
            {
                AddListViewItem(item);
            }
            lvLinks.EndUpdate();
        }

        private void AddListViewItem(TrainingLink Link)
        {
            ListViewItem oItem = new ListViewItem();
            oItem.Text = Link.CustomName;
            // Elsewhere in this form an item counts as Active exactly when its ForeColor equals
            // lvLinks.ForeColor.
            TrainingHelper.UpdateListViewItemStatus(lvLinks, oItem, Link.CustomStatus);
            // Tag holds the link object itself, which SaveData and EditItem cast back.
            oItem.Tag = Link;
            lvLinks.Items.Add(oItem);
        }

        private bool ValidateData()
        {
            bool IsValid = true;
            errorProviderArea.Clear();

            // Only an exactly empty box fails; a name made of spaces passes here and is trimmed in
            // SaveData.
            if (txtName.Text == string.Empty)
            {
                IsValid = false;
                errorProviderArea.SetError(txtName, AdministrativeUI.AdministrativeUIresources.Strings.ANameIsRequired);
            }

            return IsValid;
        }

        private void SaveData()
        {
            m_oGroup.CustomName = txtName.Text.Trim();
            // The group is saved before its links, whose saves below pass m_oGroup.GroupID and
            // CustomGroupID; the save's return value is handed to UpdateCustomID.
            m_oGroup.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingGroup(m_oArea.AreaID, m_oArea.CustomAreaID, m_oGroup.Customization));

            // Walks backwards so RemoveAt(i) only shifts items already visited. The list index
            // becomes the sort order: a link stored with CustomSortOrder 2 that is now shown first
            // is saved with 0.
            for (int i = lvLinks.Items.Count - 1; i >= 0; i--)
            {
                TrainingStatus oStatus = (lvLinks.Items[i].ForeColor == lvLinks.ForeColor) ? TrainingStatus.Active : TrainingStatus.Inactive;
                TrainingLink oLink = (TrainingLink)lvLinks.Items[i].Tag;

                // Links whose order and status are unchanged are not sent; a name change alone
                // does not trigger a save here, since names are saved from EditTrainingLink.
                if ((oLink.CustomSortOrder != i) || (oLink.CustomStatus != oStatus))
                {
                    oLink.CustomName = lvLinks.Items[i].Text;
                    oLink.CustomSortOrder = i;
                    oLink.CustomStatus = oStatus;

                    oLink.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingLink(m_oGroup.GroupID, m_oGroup.CustomGroupID, oLink.Customization));
                }

                // A link with neither a LinkID nor a CustomLinkID is dropped from the list view
                // and from the group's Links.
                if ((oLink.LinkID == 0) && (oLink.CustomLinkID == 0))
                {
                    lvLinks.Items.RemoveAt(i);

                    if ((m_oGroup.Links != null) && (m_oGroup.Links.Contains(oLink)))
                    {
                        m_oGroup.Links.Remove(oLink);
                    }
                }
            }

            // After removals, select the first remaining item, or, with none left, reset btnRemove
            // to its delete image.
            if (lvLinks.SelectedItems.Count == 0)
            {
                if (lvLinks.Items.Count > 0)
                {
                    lvLinks.Items[0].Selected = true;
                }
                else
                {
                    btnRemove.Image = Resources.XPDelete;
                }
            }

            this.Dirty = true;
        }

        /// <summary>
        /// A blank link is edited in EditTrainingLink and counts as added only if that dialog saved
        /// it and it now has a positive CustomLinkID. Dirty is checked as well because the dialog's
        /// Save button stores without returning OK.
        /// </summary>
        private void tsmiAdd_Click(object sender, EventArgs e)
        {
            TrainingLink oNewLink = new TrainingLink();
            EditTrainingLink oEdit = new EditTrainingLink(m_oAppObject, m_oGroup, oNewLink);
            oEdit.Icon = this.Icon;
            if ((oEdit.ShowDialog(this) == DialogResult.OK) || (oEdit.Dirty))
            {
                if (oNewLink.CustomLinkID > 0)
                {
                    m_oGroup.Links.Add(oNewLink);
                    AddListViewItem(oNewLink);
                    lvLinks.Items[lvLinks.Items.Count - 1].Selected = true;
                }
            }
        }

        /// <summary>
        /// Shared by the Edit menu item and double-click; with MultiSelect off, SelectedItems[0] is
        /// the single selected link. Only the displayed text is refreshed, since the dialog edits
        /// the tagged object itself.
        /// </summary>
        private void EditItem()
        {
            if ((lvLinks.SelectedItems.Count > 0) && (lvLinks.SelectedItems[0].Tag != null))
            {
                TrainingLink oLink = (TrainingLink)lvLinks.SelectedItems[0].Tag;
                EditTrainingLink oEdit = new EditTrainingLink(m_oAppObject, m_oGroup, oLink);
                oEdit.Icon = this.Icon;
                if ((oEdit.ShowDialog(this) == DialogResult.OK) || (oEdit.Dirty))
                {
                    lvLinks.SelectedItems[0].Text = oLink.CustomName;
                }
            }
        }

        private void tsmiEdit_Click(object sender, EventArgs e)
        {
            EditItem();
        }

        private void lvLinks_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            EditItem();
        }

        /// <summary>
        /// Puts the group's base Name into the box; nothing is stored until Save or Accept.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            txtName.Text = m_oGroup.Name;
        }

        /// <summary>
        /// Handles both btnAccept and btnSave: Accept closes with OK, while Save stays open and
        /// enables the links panel, which a new group needs after its first save.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (ValidateData())
            {
                SaveData();

                if (sender == btnAccept)
                {
                    this.DialogResult = DialogResult.OK;
                }
                else
                {
                    this.gbxLinks.Enabled = true;
                }
            }
        }

        private void btnMoveUp_Click(object sender, EventArgs e)
        {
            TrainingHelper.MoveListViewItem(lvLinks, true);
        }

        private void btnMoveDown_Click(object sender, EventArgs e)
        {
            TrainingHelper.MoveListViewItem(lvLinks, false);
        }

        /// <summary>
        /// Toggles the selected link between Active and Inactive rather than deleting it; the
        /// button image then shows the action the next click will take.
        /// </summary>
        private void btnRemove_Click(object sender, EventArgs e)
        {
            if (lvLinks.SelectedItems.Count > 0)
            {
                if (lvLinks.SelectedItems[0].ForeColor == lvLinks.ForeColor)
                {
                    TrainingHelper.UpdateListViewItemStatus(lvLinks, lvLinks.SelectedItems[0], TrainingStatus.Inactive);
                    btnRemove.Image = Resources.XPEnable;
                }
                else
                {
                    TrainingHelper.UpdateListViewItemStatus(lvLinks, lvLinks.SelectedItems[0], TrainingStatus.Active);
                    btnRemove.Image = Resources.XPDelete;
                }
            }
        }

        /// <summary>
        /// Keeps btnRemove's image matching the item just selected or deselected, using the same
        /// ForeColor test as SaveData.
        /// </summary>
        private void lvLinks_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            if (e.Item.ForeColor == lvLinks.ForeColor)
            {
                btnRemove.Image = Resources.XPDelete;
            }
            else
            {
                btnRemove.Image = Resources.XPEnable;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Besides layout, this routes btnSave and btnAccept to the same btnAccept_Click and makes
        /// btnClose the CancelButton, returning DialogResult.Cancel without saving.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditTrainingGroup));
            this.btnSave = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.errorProviderArea = new System.Windows.Forms.ErrorProvider(this.components);
            this.lblName = new System.Windows.Forms.Label();
            this.gbxLinks = new System.Windows.Forms.GroupBox();
            this.btnRemove = new System.Windows.Forms.Button();
            this.lvLinks = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.btnMoveDown = new System.Windows.Forms.Button();
            this.btnMoveUp = new System.Windows.Forms.Button();
            this.mnuOptions = new System.Windows.Forms.MenuStrip();
            this.tsmiAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmiEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.txtName = new System.Windows.Forms.TextBox();
            this.ttpTraining = new System.Windows.Forms.ToolTip(this.components);
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnRefresh = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderArea)).BeginInit();
            this.gbxLinks.SuspendLayout();
            this.mnuOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.ttpTraining.SetToolTip(this.btnSave, resources.GetString("btnSave.ToolTip"));
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.ttpTraining.SetToolTip(this.btnClose, resources.GetString("btnClose.ToolTip"));
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // errorProviderArea
            // 
            this.errorProviderArea.ContainerControl = this;
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // gbxLinks
            // 
            resources.ApplyResources(this.gbxLinks, "gbxLinks");
            this.gbxLinks.Controls.Add(this.btnRemove);
            this.gbxLinks.Controls.Add(this.lvLinks);
            this.gbxLinks.Controls.Add(this.btnMoveDown);
            this.gbxLinks.Controls.Add(this.btnMoveUp);
            this.gbxLinks.Controls.Add(this.mnuOptions);
            this.gbxLinks.Name = "gbxLinks";
            this.gbxLinks.TabStop = false;
            // 
            // btnRemove
            // 
            resources.ApplyResources(this.btnRemove, "btnRemove");
            this.btnRemove.Image = Resources.XPDelete;
            this.btnRemove.Name = "btnRemove";
            this.ttpTraining.SetToolTip(this.btnRemove, resources.GetString("btnRemove.ToolTip"));
            this.btnRemove.UseVisualStyleBackColor = true;
            this.btnRemove.Click += new System.EventHandler(this.btnRemove_Click);
            // 
            // lvLinks
            // 
            resources.ApplyResources(this.lvLinks, "lvLinks");
            this.lvLinks.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName});
            this.lvLinks.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.lvLinks.MultiSelect = false;
            this.lvLinks.Name = "lvLinks";
            this.lvLinks.UseCompatibleStateImageBehavior = false;
            this.lvLinks.View = System.Windows.Forms.View.Details;
            this.lvLinks.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.lvLinks_MouseDoubleClick);
            this.lvLinks.ItemSelectionChanged += new System.Windows.Forms.ListViewItemSelectionChangedEventHandler(this.lvLinks_ItemSelectionChanged);
            // 
            // colName
            // 
            resources.ApplyResources(this.colName, "colName");
            // 
            // btnMoveDown
            // 
            resources.ApplyResources(this.btnMoveDown, "btnMoveDown");
            this.btnMoveDown.Name = "btnMoveDown";
            this.ttpTraining.SetToolTip(this.btnMoveDown, resources.GetString("btnMoveDown.ToolTip"));
            this.btnMoveDown.UseVisualStyleBackColor = true;
            this.btnMoveDown.Click += new System.EventHandler(this.btnMoveDown_Click);
            // 
            // btnMoveUp
            // 
            resources.ApplyResources(this.btnMoveUp, "btnMoveUp");
            this.btnMoveUp.Name = "btnMoveUp";
            this.ttpTraining.SetToolTip(this.btnMoveUp, resources.GetString("btnMoveUp.ToolTip"));
            this.btnMoveUp.UseVisualStyleBackColor = true;
            this.btnMoveUp.Click += new System.EventHandler(this.btnMoveUp_Click);
            // 
            // mnuOptions
            // 
            this.mnuOptions.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmiAdd,
            this.tsmiEdit});
            resources.ApplyResources(this.mnuOptions, "mnuOptions");
            this.mnuOptions.Name = "mnuOptions";
            // 
            // tsmiAdd
            // 
            resources.ApplyResources(this.tsmiAdd, "tsmiAdd");
            this.tsmiAdd.Name = "tsmiAdd";
            this.tsmiAdd.Click += new System.EventHandler(this.tsmiAdd_Click);
            // 
            // tsmiEdit
            // 
            resources.ApplyResources(this.tsmiEdit, "tsmiEdit");
            this.tsmiEdit.Name = "tsmiEdit";
            this.tsmiEdit.Click += new System.EventHandler(this.tsmiEdit_Click);
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.ttpTraining.SetToolTip(this.btnAccept, resources.GetString("btnAccept.ToolTip"));
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnRefresh
            // 
            resources.ApplyResources(this.btnRefresh, "btnRefresh");
            this.btnRefresh.Name = "btnRefresh";
            this.ttpTraining.SetToolTip(this.btnRefresh, resources.GetString("btnRefresh.ToolTip"));
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // EditTrainingGroup
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.gbxLinks);
            this.Controls.Add(this.txtName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditTrainingGroup";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.EditTrainingGroup_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderArea)).EndInit();
            this.gbxLinks.ResumeLayout(false);
            this.gbxLinks.PerformLayout();
            this.mnuOptions.ResumeLayout(false);
            this.mnuOptions.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
