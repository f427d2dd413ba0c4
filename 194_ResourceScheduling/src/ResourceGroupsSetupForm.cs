/*
 * Shows the resource groups for one license in a read-only grid and lets the user add, edit or
 * delete them through the data-access object. Initialize must be called after construction and
 * before the form is used, because it supplies the data access, row colour, external-user flag and
 * license ID, and then fills the grid. Add and Edit open a modal ResourceGroupsForm; on OK the
 * group is saved, the grid is reloaded and HasChanges becomes true. Delete asks for confirmation
 * first. Each grid row's Tag holds its ResourceGroup, so Edit and Delete get the object back from
 * the selected row.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;

namespace ResourceScheduling
{
    public class ResourceGroupsSetupForm : Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private IResourceSchedulingDataAccess m_oDataAccess = null;
        /// <summary>
        /// Set to true after any save or delete and never reset, so the caller can read HasChanges
        /// after the dialog closes and decide whether to reload its own data.
        /// </summary>
        private bool m_HasChanges = false;
        private Color m_AlternateRowColor = Color.Empty;
        private Boolean m_AllowExternalUsers = false;
        /// <summary>
        /// Passed on every load and save, and to the child dialog, so all reads and writes stay
        /// within this license.
        /// </summary>
        private int m_iLicenseID;
        #endregion "Class Variables"

        private IContainer components = null;
        private ToolStrip tsResourceGroups;
        private DataGridView dgvResourceGroups;
        private DataGridViewTextBoxColumn chGroupName;
        private DataGridViewTextBoxColumn chStartTime;
        private DataGridViewTextBoxColumn chEndTime;
        private DataGridViewTextBoxColumn chMinApptDuration;
        private DataGridViewTextBoxColumn chMaxApptDuration;
        private ToolStripButton tsbtnAdd;
        private ToolStripButton tsbtnEdit;
        private ToolStripButton tsbtnDelete;

        public ResourceGroupsSetupForm()
        {
            InitializeComponent();

            //set up the help provider
            this.hpHelpProvider = new HelpProvider();
            // The help provider opens HELP_FILE_TOPIC inside HELP_FILE_NAME as a topic page when
            // help is requested for this form.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// RefreshGroups runs here and calls m_oDataAccess, so a null oDataAccess throws at once
        /// rather than later.
        /// </summary>
        public void Initialize(IResourceSchedulingDataAccess oDataAccess, Color AlternateRowColor, Boolean allowExternalUsers, int licenseID)
        {
            this.m_oDataAccess = oDataAccess;
            this.m_AlternateRowColor = AlternateRowColor;
            this.dgvResourceGroups.AlternatingRowsDefaultCellStyle.BackColor = this.m_AlternateRowColor;
            this.m_AllowExternalUsers = allowExternalUsers;
            this.m_iLicenseID = licenseID;
            this.RefreshGroups();
        }

        public bool HasChanges
        {
            get { return this.m_HasChanges; }
        }

        /// <summary>
        /// Rebuilds the grid from scratch on every call, so any previous selection is lost. Each
        /// row keeps its ResourceGroup in Tag for later edit and delete.
        /// </summary>
        private void RefreshGroups()
        {
            this.dgvResourceGroups.Rows.Clear();
            foreach (ResourceGroup oGroup in this.m_oDataAccess.LoadResourceGroups(Guid.Empty, this.m_iLicenseID))
            {
                int iRow = this.dgvResourceGroups.Rows.Add();
                this.dgvResourceGroups.Rows[iRow].Cells["chGroupName"].Value = oGroup.GroupName;
                this.dgvResourceGroups.Rows[iRow].Cells["chStartTime"].Value = oGroup.OperationHoursStart.ToShortTimeString();
                this.dgvResourceGroups.Rows[iRow].Cells["chEndTime"].Value = oGroup.OperationHoursEnd.ToShortTimeString();
                this.dgvResourceGroups.Rows[iRow].Cells["chMinApptDuration"].Value = oGroup.MinApptDuration;
                this.dgvResourceGroups.Rows[iRow].Cells["chMaxApptDuration"].Value = oGroup.MaxApptDuration;
                this.dgvResourceGroups.Rows[iRow].Tag = oGroup;
            }

            // Rows added in code are not placed in sort order, so the user's last sort column and
            // direction are applied again. With SortOrder None, rows stay in load order.
            if (this.dgvResourceGroups.SortedColumn != null)
            {
                if (this.dgvResourceGroups.SortOrder == SortOrder.Ascending)
                {
                    this.dgvResourceGroups.Sort(this.dgvResourceGroups.SortedColumn, ListSortDirection.Ascending);
                }
                else if (this.dgvResourceGroups.SortOrder == SortOrder.Descending)
                {
                    this.dgvResourceGroups.Sort(this.dgvResourceGroups.SortedColumn, ListSortDirection.Descending);
                }
            }
        }

        /// <summary>
        /// A null oGroup opens the dialog for a new group. The object that gets saved is the
        /// dialog's ResourceGroup, not oGroup itself.
        /// </summary>
        private void AddEditGroup(ResourceGroup oGroup)
        {
            using (ResourceGroupsForm oForm = new ResourceGroupsForm())
            {
                oForm.Initialize(oGroup, this.m_oDataAccess, this.m_AlternateRowColor, this.m_AllowExternalUsers, m_iLicenseID);
                if (oForm.ShowDialog() == DialogResult.OK)
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.m_oDataAccess.SaveResourceGroup(oForm.ResourceGroup, m_iLicenseID);
                    this.RefreshGroups();
                    this.m_HasChanges = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Does nothing unless a row is selected and its Tag is a ResourceGroup. MultiSelect is
        /// off, so only the first selected row is ever used.
        /// </summary>
        private void EditSelectedGroup()
        {
            if (this.dgvResourceGroups.SelectedRows != null &&
                this.dgvResourceGroups.SelectedRows.Count > 0 &&
                this.dgvResourceGroups.SelectedRows[0].Tag != null)
            {
                ResourceGroup oResourceGroup = (this.dgvResourceGroups.SelectedRows[0].Tag as ResourceGroup);

                if (oResourceGroup != null)
                {
                    // Contacts are fetched on demand the first time a group is edited. A group
                    // that really has no contacts is fetched again on every edit.
                    if (oResourceGroup.Contacts.Count == 0)
                    {
                        oResourceGroup.Contacts = m_oDataAccess.GetContactsForResourceGroup(oResourceGroup.ResourceGroupID);
                    }

                    this.AddEditGroup(oResourceGroup);
                }
            }
        }

        /// <summary>
        /// Uses the same selection guard as EditSelectedGroup. Answering No to the confirmation
        /// leaves the data and grid untouched.
        /// </summary>
        private void DeleteSelectedGroup()
        {
            if (this.dgvResourceGroups.SelectedRows != null &&
                this.dgvResourceGroups.SelectedRows.Count > 0 &&
                this.dgvResourceGroups.SelectedRows[0].Tag != null)
            {
                ResourceGroup oResourceGroup = (this.dgvResourceGroups.SelectedRows[0].Tag as ResourceGroup);
                if (oResourceGroup != null)
                {
                    if (MessageBox.Show(ResourceSchedulingResource.Strings.AreYouSureYouWantToDeleteThisGroup, ResourceSchedulingResource.Strings.ResourceGroup, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        this.Cursor = Cursors.WaitCursor;
                        this.m_oDataAccess.DeleteResourceGroup(oResourceGroup);
                        this.RefreshGroups();
                        this.m_HasChanges = true;
                        this.Cursor = Cursors.Default;
                    }
                }
            }
        }

        private void tsbtnAdd_Click(object sender, EventArgs e)
        {
            this.AddEditGroup(null);
        }

        private void tsbtnEdit_Click(object sender, EventArgs e)
        {
            this.EditSelectedGroup();
        }

        private void tsbtnDelete_Click(object sender, EventArgs e)
        {
            this.DeleteSelectedGroup();
        }

        private void dgvResourceGroups_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // A RowIndex of -1 is the column header row, so double-clicking a header does not open
            // the editor.
            if (e.RowIndex >= 0)
            {
                this.EditSelectedGroup();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Captions, sizes and layout come from the form's resource file through ApplyResources.
        /// The column Name values set here must match the strings RefreshGroups uses to index
        /// cells.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ResourceGroupsSetupForm));
            this.tsResourceGroups = new ToolStrip();
            this.tsbtnAdd = new ToolStripButton();
            this.tsbtnEdit = new ToolStripButton();
            this.tsbtnDelete = new ToolStripButton();
            this.dgvResourceGroups = new DataGridView();
            this.chGroupName = new DataGridViewTextBoxColumn();
            this.chStartTime = new DataGridViewTextBoxColumn();
            this.chEndTime = new DataGridViewTextBoxColumn();
            this.chMinApptDuration = new DataGridViewTextBoxColumn();
            this.chMaxApptDuration = new DataGridViewTextBoxColumn();
            this.tsResourceGroups.SuspendLayout();
            ((ISupportInitialize)(this.dgvResourceGroups)).BeginInit();
            this.SuspendLayout();
            // 
            // tsResourceGroups
            // 
            this.tsResourceGroups.GripStyle = ToolStripGripStyle.Hidden;
            this.tsResourceGroups.Items.AddRange(new ToolStripItem[] {
                this.tsbtnAdd,
                this.tsbtnEdit,
                this.tsbtnDelete});
            resources.ApplyResources(this.tsResourceGroups, "tsResourceGroups");
            this.tsResourceGroups.Name = "tsResourceGroups";
            // 
            // tsbtnAdd
            // 
            this.tsbtnAdd.Image = ResourceScheduling.Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbtnAdd, "tsbtnAdd");
            this.tsbtnAdd.Name = "tsbtnAdd";
            this.tsbtnAdd.Click += new EventHandler(this.tsbtnAdd_Click);
            // 
            // tsbtnEdit
            // 
            this.tsbtnEdit.Image = ResourceScheduling.Properties.Resources.XPEdit;
            resources.ApplyResources(this.tsbtnEdit, "tsbtnEdit");
            this.tsbtnEdit.Name = "tsbtnEdit";
            this.tsbtnEdit.Click += new EventHandler(this.tsbtnEdit_Click);
            // 
            // tsbtnDelete
            // 
            this.tsbtnDelete.Image = ResourceScheduling.Properties.Resources.XPDelete;
            resources.ApplyResources(this.tsbtnDelete, "tsbtnDelete");
            this.tsbtnDelete.Name = "tsbtnDelete";
            this.tsbtnDelete.Click += new EventHandler(this.tsbtnDelete_Click);
            // 
            // dgvResourceGroups
            // 
            this.dgvResourceGroups.AllowUserToAddRows = false;
            this.dgvResourceGroups.AllowUserToDeleteRows = false;
            this.dgvResourceGroups.AllowUserToResizeRows = false;
            this.dgvResourceGroups.BackgroundColor = SystemColors.Window;
            this.dgvResourceGroups.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvResourceGroups.Columns.AddRange(new DataGridViewColumn[] {
                this.chGroupName,
                this.chStartTime,
                this.chEndTime,
                this.chMinApptDuration,
                this.chMaxApptDuration});
            resources.ApplyResources(this.dgvResourceGroups, "dgvResourceGroups");
            this.dgvResourceGroups.MultiSelect = false;
            this.dgvResourceGroups.Name = "dgvResourceGroups";
            this.dgvResourceGroups.ReadOnly = true;
            this.dgvResourceGroups.RowHeadersVisible = false;
            this.dgvResourceGroups.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dgvResourceGroups.CellDoubleClick += new DataGridViewCellEventHandler(this.dgvResourceGroups_CellDoubleClick);
            // 
            // chGroupName
            // 
            resources.ApplyResources(this.chGroupName, "chGroupName");
            this.chGroupName.Name = "chGroupName";
            this.chGroupName.ReadOnly = true;
            // 
            // chStartTime
            // 
            resources.ApplyResources(this.chStartTime, "chStartTime");
            this.chStartTime.Name = "chStartTime";
            this.chStartTime.ReadOnly = true;
            // 
            // chEndTime
            // 
            resources.ApplyResources(this.chEndTime, "chEndTime");
            this.chEndTime.Name = "chEndTime";
            this.chEndTime.ReadOnly = true;
            // 
            // chMinApptDuration
            // 
            resources.ApplyResources(this.chMinApptDuration, "chMinApptDuration");
            this.chMinApptDuration.Name = "chMinApptDuration";
            this.chMinApptDuration.ReadOnly = true;
            // 
            // chMaxApptDuration
            // 
            resources.ApplyResources(this.chMaxApptDuration, "chMaxApptDuration");
            this.chMaxApptDuration.Name = "chMaxApptDuration";
            this.chMaxApptDuration.ReadOnly = true;
            // 
            // ResourceGroupsSetupForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.dgvResourceGroups);
            this.Controls.Add(this.tsResourceGroups);
            this.Name = "ResourceGroupsSetupForm";
            this.tsResourceGroups.ResumeLayout(false);
            this.tsResourceGroups.PerformLayout();
            ((ISupportInitialize)(this.dgvResourceGroups)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
