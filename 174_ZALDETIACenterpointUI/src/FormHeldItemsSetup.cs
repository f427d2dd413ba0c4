/*
 * Edits the list of held item types. The list is loaded through the application object's remote
 * SQL access when the form is built, and bound to a two-column grid of name and active flag; the
 * grid lets users add rows but not delete them. On Accept, the pending cell edit is committed and
 * the names are checked for blanks and for duplicates that differ only in case or surrounding
 * spaces. The whole list is saved back and the dialog closes with OK only if every check passes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Held Items setup screen
    /// </summary>
    public class FormHeldItemsSetup : Form
    {

        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// The grid edits this list through the BindingSource, and the same object is passed to
        /// SaveHeldItemTypes on Accept.
        /// </summary>
        private HeldItemTypeList m_lHeldItems;

        public FormHeldItemsSetup(clsApplicationObject appObject)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            m_oAppObject = appObject;
            m_lHeldItems = m_oAppObject.RemoteDataAccessSQL.GetHeldItemTypes();

            BindingSource bindSource = new BindingSource();
            bindSource.DataSource = m_lHeldItems;
            dgvItems.DataSource = bindSource;
            
            // DataSource is assigned before AutoGenerateColumns is turned off, so Clear removes
            // both the designer columns and any generated ones before the two columns are rebuilt.
            dgvItems.Columns.Clear();
            dgvItems.AllowUserToAddRows = true;
            dgvItems.AutoGenerateColumns = false;
            // This column is added first, so it is cell 0, which ValidData reads.
            DataGridViewColumn namCol = CommonLibrary.DataGridViewHelper.MakeTextColumn("Name", "Item Name", true);
            namCol.Width = 160;
            ((DataGridViewTextBoxColumn)namCol).MaxInputLength = 50;
            namCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dgvItems.Columns.Add(namCol);
            DataGridViewColumn activeCol = CommonLibrary.DataGridViewHelper.MakeCheckBoxColumn("Active", "Active", true);
            activeCol.Width = 50;
            activeCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dgvItems.Columns.Add(activeCol);
        }

        private bool ValidData()
        {
            bool retVal = true;
            List<string> itemNames = new List<string>();
            // With AllowUserToAddRows on, the grid's last row is the empty new-row placeholder, so
            // it is left out of the checks.
            int count = dgvItems.Rows.Count - 1;
            for (int i = 0; i < count; i++)
            {
                string itemName = (string)dgvItems.Rows[i].Cells[0].Value;
                if (string.IsNullOrEmpty(itemName))
                {
                    // The loop stops at the first problem, so the user sees one message for each
                    // Accept attempt.
                    ZALDETIABox.Show(CenterpointUIResources.Strings.EmptyItemNamesAreNotAllowed, CenterpointUIResources.Strings.HeldItemConfiguration);
                    retVal = false;
                    break;
                }
                // Names are compared after Trim and ToLower, so "Pallet" and " pallet " count as
                // duplicates.
                if (itemNames.Contains(itemName.Trim().ToLower()))
                {
                    ZALDETIABox.Show(CenterpointUIResources.Strings.CannotSaveDuplicateItem + itemName, CenterpointUIResources.Strings.HeldItemConfiguration);
                    retVal = false;
                    break;
                }
                itemNames.Add(itemName.Trim().ToLower());
            }
            return retVal;
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // EndEdit pushes a cell still being edited into the bound list; without it, the last
            // typed value would be missed by both the check and the save.
            dgvItems.EndEdit();
            if (ValidData())
            {
                m_oAppObject.RemoteDataAccessSQL.SaveHeldItemTypes(m_lHeldItems);
                this.DialogResult = DialogResult.OK;
            }
            else
                this.DialogResult = DialogResult.None;
        }
                
        #region Dispose()
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormHeldItemsSetup));
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.dgvItems = new System.Windows.Forms.DataGridView();
            this.columnItemName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.columnActive = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvItems)).BeginInit();
            this.SuspendLayout();
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.dgvItems);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            // 
            // dgvItems
            // 
            this.dgvItems.AllowUserToDeleteRows = false;
            this.dgvItems.AllowUserToResizeRows = false;
            this.dgvItems.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.columnItemName,
            this.columnActive});
            resources.ApplyResources(this.dgvItems, "dgvItems");
            this.dgvItems.MultiSelect = false;
            this.dgvItems.Name = "dgvItems";
            this.dgvItems.RowHeadersVisible = false;
            this.dgvItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            // 
            // columnItemName
            // 
            this.columnItemName.FillWeight = 180F;
            resources.ApplyResources(this.columnItemName, "columnItemName");
            this.columnItemName.Name = "columnItemName";
            // 
            // columnActive
            // 
            this.columnActive.FillWeight = 40F;
            resources.ApplyResources(this.columnActive, "columnActive");
            this.columnActive.Name = "columnActive";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.FillWeight = 180F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // FormHeldItemsSetup
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormHeldItemsSetup";
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvItems)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.DataGridView dgvItems;
        private System.Windows.Forms.DataGridViewTextBoxColumn columnItemName;
        private System.Windows.Forms.DataGridViewCheckBoxColumn columnActive;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;

    }
}
