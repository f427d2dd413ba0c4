/*
 * Shows the custom setup charges returned by the remote SQL data access in a sortable list, and
 * lets the user add, edit or delete one charge at a time. Add, Edit and Delete each open or
 * confirm a dialog and then call SaveCustomSetupCharge before changing the list, so the list
 * changes only after the save call returns. UpdateListViewItem is the one place that maps a charge
 * onto its row's eight columns. It also stores the charge object in the row's Tag, which Edit and
 * Delete read back. Column clicks drive a ListViewColumnSorter that the constructor installs
 * before the first load.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using CenterpointUIResources;

namespace ZALDETIA.CenterpointUI
{
    public class FormCustomSetupChargeList : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Custom_Setup_Charges_Form.htm";

        /// <summary>
        /// Shared by the list view and the column-click handler; it holds the current sort column,
        /// the sort direction, and whether values compare as text or as currency.
        /// </summary>
        private ListViewColumnSorter lvwColumnSorter;

        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;

        public FormCustomSetupChargeList(ZALDETIA.ApplicationObject.clsApplicationObject oAppObject)
        {
            m_oAppObject = oAppObject;

            // When the configured icon is null, the form keeps its own icon.
            if (m_oAppObject.AppConfig.ApplicationIconActual != null)
            {
                this.Icon = m_oAppObject.AppConfig.ApplicationIconActual;
            }

            InitializeComponent();

            #region Help
            // F1 or the title-bar help button opens HELP_FILE_TOPIC from HELP_FILE_NAME.
            this.hpHelpProvider = new HelpProvider();

            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion

            // Installed before LoadCustomSetupCharges adds rows; its order starts as None, so
            // Compare returns 0 for every pair until a column is clicked.
            lvwColumnSorter = new ListViewColumnSorter();
            listViewCharges.ListViewItemSorter = lvwColumnSorter;

            LoadCustomSetupCharges();
        }

        private void butAdd_Click(object sender, EventArgs e)
        {
            // A fresh CustomSetupCharge is edited; nothing is saved or listed unless the dialog
            // returns OK.
            FormEditCustomSetupCharge oForm = new FormEditCustomSetupCharge(this.Icon, new CustomSetupCharge());
            if (oForm.ShowDialog(this) == DialogResult.OK)
            {
                // The save call's return value becomes the charge's ID, and that ID is the row's
                // text, which UpdateListViewItem copies into the first column.
                oForm.CustomSetupCharge.ID = m_oAppObject.RemoteDataAccessSQL.SaveCustomSetupCharge(oForm.CustomSetupCharge);

                ListViewItem lvi = new ListViewItem(oForm.CustomSetupCharge.ID.ToString());
                UpdateListViewItem(lvi, oForm.CustomSetupCharge);
                listViewCharges.Items.Add(lvi);
            }
        }

        private void butEdit_Click(object sender, EventArgs e)
        {
            // MultiSelect is off, so the count is 0 or 1 and this fails only when nothing is
            // selected; the same check guards Delete and the context menu.
            if (listViewCharges.SelectedItems.Count == 1)
            {
                FormEditCustomSetupCharge oForm = new FormEditCustomSetupCharge(this.Icon, (CustomSetupCharge)listViewCharges.SelectedItems[0].Tag);
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    // The return value is not used here, because the row keeps the ID text it
                    // already had.
                    m_oAppObject.RemoteDataAccessSQL.SaveCustomSetupCharge(oForm.CustomSetupCharge);
                    UpdateListViewItem(listViewCharges.SelectedItems[0], oForm.CustomSetupCharge);
                }
            }
            else
            {
                MessageBox.Show(this, Strings.PleaseSelectASetupChargeFromTheListToEdit, this.Text);
                listViewCharges.Focus();
            }
        }

        private void butDelete_Click(object sender, EventArgs e)
        {
            if (listViewCharges.SelectedItems.Count == 1)
            {
                CustomSetupCharge oCustomSetupCharge = (CustomSetupCharge)listViewCharges.SelectedItems[0].Tag;
                // The charge's name is shown with the confirmation text; any answer but Yes leaves
                // both the charge and the row untouched.
                if (ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteThisSetupCharge, oCustomSetupCharge.Name, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // Deleting is a save with Deleted set rather than a separate call; the row is
                    // removed only after that save returns.
                    oCustomSetupCharge.Deleted = true;
                    m_oAppObject.RemoteDataAccessSQL.SaveCustomSetupCharge(oCustomSetupCharge);
                    listViewCharges.SelectedItems[0].Remove();
                }
            }
            else
            {
                MessageBox.Show(this, Strings.PleaseSelectASetupChargeFromTheListToDelete, this.Text);
                listViewCharges.Focus();
            }
        }

        /// <summary>
        /// Rebuilds a row in header order: ID, Active, Name, Description, list price, dealer price,
        /// type, dealer taxable. The ID is read from the row text before Clear so it survives as
        /// the first column, which is why both callers create the item with the ID as its text.
        /// Prices use the currency format "c", and ListViewColumnSorter parses them back after
        /// stripping "$" when a Price column is sorted.
        /// </summary>
        private void UpdateListViewItem(ListViewItem lvi, CustomSetupCharge oCustomSetupCharge)
        {
            string sID = lvi.Text;
            lvi.SubItems.Clear();
            lvi.SubItems.Add(sID);
            lvi.SubItems.Add(oCustomSetupCharge.Active ? "Yes" : "No");
            lvi.SubItems.Add(oCustomSetupCharge.Name);
            lvi.SubItems.Add(oCustomSetupCharge.Description);
            lvi.SubItems.Add(oCustomSetupCharge.ListPrice.ToString("c"));
            lvi.SubItems.Add(oCustomSetupCharge.DealerPrice.ToString("c"));
            lvi.SubItems.Add(oCustomSetupCharge.CustomSetupChargeType.ToString());
            lvi.SubItems.Add(oCustomSetupCharge.DealerTaxable.ToString());
            lvi.Tag = oCustomSetupCharge;
        }

        /// <summary>
        /// Reuses the Edit path, including its select-one message.
        /// </summary>
        private void listViewCharges_DoubleClick(object sender, EventArgs e)
        {
            butEdit_Click(sender, e);
        }

        private void LoadCustomSetupCharges()
        {
            CustomSetupChargeList oCustomSetupChargeList = m_oAppObject.RemoteDataAccessSQL.GetCustomSetupCharges(false);

            // BeginUpdate and EndUpdate make the list repaint once after all rows are added, not
            // once per row.
            listViewCharges.BeginUpdate();
            foreach (CustomSetupCharge oCustomSetupCharge in oCustomSetupChargeList)
            {
                ListViewItem lvi = new ListViewItem(oCustomSetupCharge.ID.ToString());
                UpdateListViewItem(lvi, oCustomSetupCharge);
                listViewCharges.Items.Add(lvi);
            }
            listViewCharges.EndUpdate();
        }

        /// <summary>
        /// Add always stays enabled; Edit and Delete are enabled only when exactly one row is
        /// selected.
        /// </summary>
        private void contextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            if (listViewCharges.SelectedItems.Count == 1)
            {
                editToolStripMenuItem.Enabled = true;
                deleteToolStripMenuItem.Enabled = true;
            }
            else
            {
                editToolStripMenuItem.Enabled = false;
                deleteToolStripMenuItem.Enabled = false;
            }
        }

        /// <summary>
        /// Example: a first click on column 4 (list price) sets Currency, column 4 and Ascending; a
        /// second click on it flips to Descending; a click on column 2 (name) then returns to Text
        /// and Ascending. The data type is re-chosen only when the column changes, and depends on
        /// whether the header text from resources contains "Price".
        /// </summary>
        private void listViewCharges_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Determine if clicked column is already the column that is being sorted.
            if (e.Column != lvwColumnSorter.SortColumn)
            {
                if (listViewCharges.Columns[e.Column].Text.Contains("Price"))
                {
                    lvwColumnSorter.DataType = "Currency";
                }
                else
                {
                    lvwColumnSorter.DataType = "Text";
                }
            }

            // Determine if clicked column is already the column that is being sorted.
            if (e.Column == lvwColumnSorter.SortColumn)
            {
                // Reverse the current sort direction for this column.
                if (lvwColumnSorter.Order == SortOrder.Ascending)
                {
                    lvwColumnSorter.Order = SortOrder.Descending;
                }
                else
                {
                    // Also reached on the first click of column 0: the sorter starts on column 0
                    // with Order None, which is not Ascending, so the sort begins ascending.
                    lvwColumnSorter.Order = SortOrder.Ascending;
                }
            }
            else
            {
                // Set the column number that is to be sorted; default to ascending.
                lvwColumnSorter.SortColumn = e.Column;
                lvwColumnSorter.Order = SortOrder.Ascending;
            }

            // Re-sorts with the sorter's updated column, order and type.
            listViewCharges.Sort();

        }

        /// <summary>
        /// components owns the context menu strip, which InitializeComponent creates with it as the
        /// container.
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
        /// Close has DialogResult OK and is also the form's CancelButton, so Esc closes the form
        /// with OK; the context menu items reuse the button click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCustomSetupChargeList));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butDelete = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.butClose = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listViewCharges = new System.Windows.Forms.ListView();
            this.colHeadID = new System.Windows.Forms.ColumnHeader();
            this.colHeadActive = new System.Windows.Forms.ColumnHeader();
            this.colHeadName = new System.Windows.Forms.ColumnHeader();
            this.colHeadDescription = new System.Windows.Forms.ColumnHeader();
            this.colHeadListPrice = new System.Windows.Forms.ColumnHeader();
            this.colHeadDealerPrice = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colDealerTaxable = new System.Windows.Forms.ColumnHeader();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butDelete);
            this.panel1.Controls.Add(this.butEdit);
            this.panel1.Controls.Add(this.butAdd);
            this.panel1.Controls.Add(this.butClose);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butDelete
            // 
            resources.ApplyResources(this.butDelete, "butDelete");
            this.butDelete.Name = "butDelete";
            this.butDelete.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butAdd
            // 
            resources.ApplyResources(this.butAdd, "butAdd");
            this.butAdd.Name = "butAdd";
            this.butAdd.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // butClose
            // 
            resources.ApplyResources(this.butClose, "butClose");
            this.butClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.butClose.Name = "butClose";
            this.butClose.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.listViewCharges);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listViewCharges
            // 
            this.listViewCharges.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHeadID,
            this.colHeadActive,
            this.colHeadName,
            this.colHeadDescription,
            this.colHeadListPrice,
            this.colHeadDealerPrice,
            this.colType,
            this.colDealerTaxable});
            this.listViewCharges.ContextMenuStrip = this.contextMenuStrip1;
            resources.ApplyResources(this.listViewCharges, "listViewCharges");
            this.listViewCharges.FullRowSelect = true;
            this.listViewCharges.HideSelection = false;
            this.listViewCharges.MultiSelect = false;
            this.listViewCharges.Name = "listViewCharges";
            this.listViewCharges.UseCompatibleStateImageBehavior = false;
            this.listViewCharges.View = System.Windows.Forms.View.Details;
            this.listViewCharges.DoubleClick += new System.EventHandler(this.listViewCharges_DoubleClick);
            this.listViewCharges.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listViewCharges_ColumnClick);
            // 
            // colHeadID
            // 
            resources.ApplyResources(this.colHeadID, "colHeadID");
            // 
            // colHeadActive
            // 
            resources.ApplyResources(this.colHeadActive, "colHeadActive");
            // 
            // colHeadName
            // 
            resources.ApplyResources(this.colHeadName, "colHeadName");
            // 
            // colHeadDescription
            // 
            resources.ApplyResources(this.colHeadDescription, "colHeadDescription");
            // 
            // colHeadListPrice
            // 
            resources.ApplyResources(this.colHeadListPrice, "colHeadListPrice");
            // 
            // colHeadDealerPrice
            // 
            resources.ApplyResources(this.colHeadDealerPrice, "colHeadDealerPrice");
            // 
            // colType
            // 
            resources.ApplyResources(this.colType, "colType");
            // 
            // colDealerTaxable
            // 
            resources.ApplyResources(this.colDealerTaxable, "colDealerTaxable");
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addToolStripMenuItem,
            this.editToolStripMenuItem,
            this.deleteToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            resources.ApplyResources(this.contextMenuStrip1, "contextMenuStrip1");
            this.contextMenuStrip1.Opening += new System.ComponentModel.CancelEventHandler(this.contextMenuStrip1_Opening);
            // 
            // addToolStripMenuItem
            // 
            this.addToolStripMenuItem.Name = "addToolStripMenuItem";
            resources.ApplyResources(this.addToolStripMenuItem, "addToolStripMenuItem");
            this.addToolStripMenuItem.Click += new System.EventHandler(this.butAdd_Click);
            // 
            // editToolStripMenuItem
            // 
            this.editToolStripMenuItem.Name = "editToolStripMenuItem";
            resources.ApplyResources(this.editToolStripMenuItem, "editToolStripMenuItem");
            this.editToolStripMenuItem.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.butDelete_Click);
            // 
            // FormCustomSetupChargeList
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butClose;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "FormCustomSetupChargeList";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listViewCharges;
        private System.Windows.Forms.ColumnHeader colHeadName;
        private System.Windows.Forms.ColumnHeader colHeadDescription;
        private System.Windows.Forms.ColumnHeader colHeadListPrice;
        private System.Windows.Forms.ColumnHeader colHeadDealerPrice;
        private System.Windows.Forms.ColumnHeader colHeadActive;
        private System.Windows.Forms.Button butClose;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butAdd;
        private System.Windows.Forms.ColumnHeader colHeadID;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem addToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem editToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
        private System.Windows.Forms.ColumnHeader colType;
        private System.Windows.Forms.ColumnHeader colDealerTaxable;
    }
}
