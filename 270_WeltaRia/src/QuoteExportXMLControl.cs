/*
 * Lets the user choose which quotation properties go into an XML export and rename them.
 * Initialize reflects over clsQuotation to build one checkbox row per exportable property,
 * expanding some properties into several rows, and then checks and renames the rows that a saved
 * XMLFieldList names by Data. Each row's Tag is an XMLField whose Name follows the third column.
 * Fields returns the Tags of the checked rows, the context menu renames the selected row, and
 * header clicks sort the list through the shared column and order fields.
 */
namespace WeltaRia
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Reflection;
    using System.Windows.Forms;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;

    /// <summary>
    /// Summary description for QuoteExportXMLControl.
    /// </summary>
    public class QuoteExportXMLControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Index of the column last sorted on; compared with each click to decide whether to switch
        /// columns or reverse the order.
        /// </summary>
        private int m_iColumn;
        private System.Windows.Forms.SortOrder m_eSortOrder;
        /// <summary>
        /// One type per list column, passed to the comparer for the clicked column.
        /// </summary>
        private System.Type[] m_oTypes;

        private System.Windows.Forms.ListView listViewFields;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem menuItem1;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public QuoteExportXMLControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Rows must exist before the saved selection is applied, and the sort state must be filled
        /// before the click handler is hooked, which keeps this order of steps.
        /// </summary>
        public void Initialize(XMLFieldList CurrentFields)
        {
            LoadQuoteFields();
            LoadCurrentFields(CurrentFields);

            m_iColumn = 0;
            m_eSortOrder = System.Windows.Forms.SortOrder.Descending;
            m_oTypes = new Type[3];
            m_oTypes[0] = typeof(String);
            m_oTypes[1] = typeof(String);
            m_oTypes[2] = typeof(String);

            this.listViewFields.ColumnClick += new ColumnClickEventHandler(this.listViewFields_ColumnClick);
            // With m_iColumn already 0, this simulated click turns the preset Descending into
            // Ascending, so the list starts in ascending order by field name.
            this.listViewFields_ColumnClick(listViewFields, new System.Windows.Forms.ColumnClickEventArgs(0));
        }

        /// <summary>
        /// Builds a new list from the Tags of checked rows only; if nothing is checked the result
        /// is empty.
        /// </summary>
        public XMLFieldList Fields
        {
            get
            {
                XMLFieldList retVal = new XMLFieldList();
                foreach (ListViewItem lvi in this.listViewFields.Items)
                {
                    if (lvi.Checked)
                    {
                        retVal.Add(lvi.Tag);
                    }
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteExportXMLControl));
            this.listViewFields = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            // 
            // listViewFields
            // 
            this.listViewFields.CheckBoxes = true;
            this.listViewFields.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3});
            this.listViewFields.ContextMenu = this.contextMenu1;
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
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem1});
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 0;
            resources.ApplyResources(this.menuItem1, "menuItem1");
            this.menuItem1.Click += new System.EventHandler(this.menuItem1_Click);
            // 
            // QuoteExportXMLControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewFields);
            this.Name = "QuoteExportXMLControl";
            this.ResumeLayout(false);

        }

        #endregion

        /// <summary>
        /// Each saved field marks the first row whose Data equals its own and gives that row the
        /// saved export name. Saved entries with no matching row are ignored, and null input
        /// changes nothing.
        /// </summary>
        private void LoadCurrentFields(XMLFieldList CurrentFields)
        {
            if (CurrentFields != null)
            {
                foreach (XMLField f in CurrentFields)
                {
                    foreach (ListViewItem lvi in listViewFields.Items)
                    {
                        if (((XMLField)lvi.Tag).Data == f.Data)
                        {
                            lvi.Checked = true;
                            lvi.SubItems[2].Text = f.Name;
                            ((XMLField)lvi.Tag).Name = f.Name;
                            // Only the first matching row is updated, so a Data key that appears
                            // on two rows selects just the earlier one.
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Accepts only properties with exactly one DealerXMLExportAttribute declared on the
        /// property itself whose IsExportable is set. A plain property P with description D becomes
        /// the row (P, D, P), with Name and Data both P.
        /// </summary>
        private void LoadQuoteFields()
        {
            clsQuotation q = new clsQuotation();
            PropertyInfo[] props = q.GetType().GetProperties();
            foreach (PropertyInfo pi in props)
            {
                DealerXMLExportAttribute[] atts = (DealerXMLExportAttribute[])pi.GetCustomAttributes(typeof(DealerXMLExportAttribute), false);
                if (atts.Length == 1 && atts[0].IsExportable)
                {
                    //performed special custom handling
                    if (atts[0].NeedsSpecialHandling)
                    {
                        // Matched in lower case, so new case labels must be written in lower case.
                        switch (pi.Name.ToLower())
                        {
                            case "pit":
                                // The property itself is not listed; it gives one UserID row whose
                                // Data is the path PIT.gUserID.
                                ListViewItem lvi = this.CreateListViewItem("UserID"
                                    , "User ID"
                                    , "UserID"
                                    , "UserID"
                                    , "PIT.gUserID"
                                    );
                                listViewFields.Items.Add(lvi);
                                break;
                            case "clientid":
                                // Built the same way as a plain property, even though it is
                                // flagged for special handling.
                                ListViewItem lvi2 = this.CreateListViewItem(pi.Name
                                    , atts[0].Description
                                    , pi.Name
                                    , pi.Name
                                    , pi.Name
                                    );
                                listViewFields.Items.Add(lvi2);
                                break;
                            case "clientinfo":
                                // Adds one row per ClientsStruct property instead of a row for
                                // this property.
                                AddClientInfoFields();
                                break;
                            case "extrafields": //Load the extra fields
                                // Ten rows, ExtraField0 through ExtraField9, with Data
                                // ExtraFields.0 through ExtraFields.9.
                                for (int i = 0; i < 10; i++)
                                {
                                    ListViewItem lvi4 = this.CreateListViewItem("ExtraField" + i.ToString()
                                        , "ExtraField" + i.ToString()
                                        , "ExtraField" + i.ToString()
                                        , "ExtraField" + i.ToString()
                                        , "ExtraFields." + i.ToString()
                                        );
                                    listViewFields.Items.Add(lvi4);
                                }
                                break;
                            default:
                                // An unhandled special name gets no row; it is only printed to the
                                // console.
                                Console.WriteLine(pi.Name);
                                break;
                        }
                    }
                    else
                    {
                        ListViewItem lvi = this.CreateListViewItem(pi.Name
                            , atts[0].Description
                            , pi.Name
                            , pi.Name
                            , pi.Name
                            );
                        listViewFields.Items.Add(lvi);
                    }
                }
            }
        }

        /// <summary>
        /// Adds specialized fields for the various Client info fields.  They can export
        /// in an array or included in the QuoteHeader.  
        /// </summary>
        private void AddClientInfoFields()
        {
            // The first column and Data carry a clientinfo. prefix, while the description, export
            // name and XML name use the bare name. For a property P, the row shows clientinfo.P,
            // P, P, and its XMLField has Name P and Data clientinfo.P.
            ClientsStruct cs = new ClientsStruct();
            PropertyInfo[] props = cs.GetType().GetProperties();
            foreach (PropertyInfo pi in props)
            {
                ListViewItem lvi = this.CreateListViewItem("clientinfo." + pi.Name
                    , pi.Name
                    , pi.Name
                    , pi.Name
                    , "clientinfo." + pi.Name
                    );
                listViewFields.Items.Add(lvi);
            }
        }

        /// <summary>
        /// Creates a standard Quote Export ListViewItem
        /// </summary>
        private ListViewItem CreateListViewItem(string FieldName, string Description, string ExportName, string XmlName, string XmlData)
        {
            // Column 2 holds the export name; the rename menu and LoadCurrentFields keep it equal
            // to the Tag's Name.
            ListViewItem lvi = new ListViewItem(new string[] { FieldName, Description, ExportName });
            XMLField xf = new XMLField();
            xf.Name = XmlName;
            xf.Data = XmlData;
            lvi.Tag = xf;

            return lvi;
        }

        /// <summary>
        /// A click on the current column toggles between Ascending and Descending; a click on
        /// another column makes that column current and sorts it Ascending. Because m_oTypes is
        /// read by e.Column, the column index must be below three.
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

        private void menuItem1_Click(object sender, EventArgs e)
        {
            // MultiSelect is off, so this test only skips the case where no row is selected.
            if (this.listViewFields.SelectedItems.Count == 1)
            {
                // Starts the dialog from the displayed export name and uses the parent form's
                // icon, so the control must sit on a form.
                FormExportName f = new FormExportName(this.ParentForm.Icon, this.listViewFields.SelectedItems[0].SubItems[2].Text);
                if (f.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                {
                    // Changes both the column text and the Tag name so the rename reaches Fields.
                    this.listViewFields.SelectedItems[0].SubItems[2].Text = f.XMLName;
                    ((XMLField)this.listViewFields.SelectedItems[0].Tag).Name = f.XMLName;
                }
            }
        }
    }
}
