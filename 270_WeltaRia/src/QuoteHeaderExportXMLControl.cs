/*
 * Keeps an editable list of name-to-XPath pairs for a quote header export, with no fixed rows and
 * no checkboxes. Initialize copies a saved XMLFieldList into rows, with the name in the first
 * column and the XPath in the second, and each row's Tag is a new XMLField holding the same pair.
 * Add, edit (also by double-click) and delete work on those rows through dialogs. Fields returns
 * the Tag of every row, and header clicks toggle the sort through the shared column and order
 * fields.
 */
namespace WeltaRia
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;

    /// <summary>
    /// Summary description for QuoteHeaderExportXMLControl.
    /// </summary>
    public class QuoteHeaderExportXMLControl : System.Windows.Forms.UserControl
    {
        private int m_iColumn;
        private System.Windows.Forms.SortOrder m_eSortOrder;
        /// <summary>
        /// Two entries, one per column, selected by the clicked column index when the comparer is
        /// built.
        /// </summary>
        private System.Type[] m_oTypes;

        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Button butAdd;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.Button butDelete;
        private System.Windows.Forms.ListView listViewFields;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public QuoteHeaderExportXMLControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Call once after construction. The column-click and double-click handlers are hooked
        /// here, so the list ignores clicks until then.
        /// </summary>
        public void Initialize(XMLFieldList CurrentFields)
        {
            LoadCurrentFields(CurrentFields);

            m_iColumn = 0;
            m_eSortOrder = System.Windows.Forms.SortOrder.Descending;
            m_oTypes = new Type[2];
            m_oTypes[0] = typeof(String);
            m_oTypes[1] = typeof(String);

            this.listViewFields.ColumnClick += new ColumnClickEventHandler(this.listViewFields_ColumnClick);
            // m_iColumn is already 0, so this flips the preset Descending to Ascending, and the
            // list starts sorted ascending by name.
            this.listViewFields_ColumnClick(listViewFields, new System.Windows.Forms.ColumnClickEventArgs(0));
            this.listViewFields.DoubleClick += new EventHandler(listViewFields_DoubleClick);
        }

        /// <summary>
        /// Every row is exported, because this list has no checkboxes to filter on; an empty list
        /// gives an empty result.
        /// </summary>
        public XMLFieldList Fields
        {
            get
            {
                XMLFieldList retVal = new XMLFieldList();
                foreach (ListViewItem lvi in this.listViewFields.Items)
                {
                    retVal.Add(lvi.Tag);
                }
                return retVal;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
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
        /// Each saved field gets a new XMLField as its Tag rather than the saved object, so later
        /// edits change only the Tags. A null list adds nothing.
        /// </summary>
        private void LoadCurrentFields(XMLFieldList CurrentFields)
        {
            if (CurrentFields != null)
            {
                foreach (XMLField f in CurrentFields)
                {
                    ListViewItem lvi = new ListViewItem();
                    lvi.Text = f.Name;
                    lvi.SubItems.Add(f.Data);
                    XMLField xf = new XMLField();
                    xf.Data = f.Data;
                    xf.Name = f.Name;
                    lvi.Tag = xf;
                    listViewFields.Items.Add(lvi);
                }
            }
        }

        /// <summary>
        /// A repeated click on the sorted column reverses its order, and a new column starts
        /// ascending. For example, with name ascending, a click on column 1 sorts by XPath
        /// ascending. e.Column must be 0 or 1 to index m_oTypes.
        /// </summary>
        private void listViewFields_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            // Determine whether the column is the same as the last column clicked.
            Type t = m_oTypes[e.Column];
            if (e.Column != m_iColumn)
            {
                // Set the sort column to the new column.
                m_iColumn = e.Column;
                // Set the sort order to ascending by default.
                m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
            }
            else
            {
                // Determine what the last sort order was and change it.
                if (m_eSortOrder == System.Windows.Forms.SortOrder.Ascending)
                {
                    m_eSortOrder = System.Windows.Forms.SortOrder.Descending;
                }
                else
                {
                    m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
                }
            }

            // Set the ListViewItemSorter property to a new ListViewItemComparer
            // object.
            this.listViewFields.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, t);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteHeaderExportXMLControl));
            this.panel1 = new System.Windows.Forms.Panel();
            this.butDelete = new System.Windows.Forms.Button();
            this.butEdit = new System.Windows.Forms.Button();
            this.butAdd = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listViewFields = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butDelete);
            this.panel1.Controls.Add(this.butEdit);
            this.panel1.Controls.Add(this.butAdd);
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
            // panel2
            // 
            this.panel2.Controls.Add(this.listViewFields);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // listViewFields
            // 
            this.listViewFields.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listViewFields, "listViewFields");
            this.listViewFields.FullRowSelect = true;
            this.listViewFields.MultiSelect = false;
            this.listViewFields.Name = "listViewFields";
            this.listViewFields.UseCompatibleStateImageBehavior = false;
            this.listViewFields.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // QuoteHeaderExportXMLControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "QuoteHeaderExportXMLControl";
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private void butDelete_Click(object sender, System.EventArgs e)
        {
            if (listViewFields.SelectedItems.Count == 1)
            {
                // Asks for a Yes/No confirmation and removes the single selected row only on Yes.
                if (MessageBox.Show(this, QuoteExportResources.Strings.DeleteThisItem, QuoteExportResources.Strings.Delete, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    listViewFields.Items.Remove(listViewFields.SelectedItems[0]);
                }
            }
        }

        private void butAdd_Click(object sender, System.EventArgs e)
        {
            // Opens with an empty name and XPath; duplicates of existing names are accepted as
            // entered.
            FormQuoteHeaderField f = new FormQuoteHeaderField(this.ParentForm.Icon, "", "");
            if (f.ShowDialog(this) == DialogResult.OK)
            {
                ListViewItem lvi = new ListViewItem();
                lvi.Text = f.XMLName;
                // The XPath goes both into the second column and into the Tag's Data, which is
                // what Fields exports.
                lvi.SubItems.Add(f.XPath);
                XMLField xf = new XMLField();
                xf.Data = f.XPath;
                xf.Name = f.XMLName;
                lvi.Tag = xf;
                listViewFields.Items.Add(lvi);
            }
        }

        private void listViewFields_DoubleClick(object sender, EventArgs e)
        {
            // Double-click reuses the edit path, so it acts only when exactly one row is selected.
            this.butEdit_Click(sender, e);
        }

        private void butEdit_Click(object sender, System.EventArgs e)
        {
            if (listViewFields.SelectedItems.Count == 1)
            {
                // Prefills the dialog from the row's two columns and uses the parent form's icon,
                // so the control must be hosted on a form.
                FormQuoteHeaderField f = new FormQuoteHeaderField(this.ParentForm.Icon, listViewFields.SelectedItems[0].Text, listViewFields.SelectedItems[0].SubItems[1].Text);
                if (f.ShowDialog(this) == DialogResult.OK)
                {
                    listViewFields.SelectedItems[0].Text = f.XMLName;
                    listViewFields.SelectedItems[0].SubItems[1].Text = f.XPath;
                    XMLField xf = new XMLField();
                    xf.Data = f.XPath;
                    xf.Name = f.XMLName;
                    // Replaces the Tag with a new XMLField, so the object the row held before is
                    // not changed.
                    listViewFields.SelectedItems[0].Tag = xf;
                }
            }
        }
    }
}
