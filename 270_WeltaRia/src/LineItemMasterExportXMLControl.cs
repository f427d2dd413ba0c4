using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Windows.Forms;
using System.Drawing;
using System.Reflection;

namespace WeltaRia
{
    /// <summary>
    /// This form is used to edit the LineItemMaster portion of DealerXMLExport for the Dealer XML Export
    /// </summary>
    public class LineItemMasterExportXMLControl : System.Windows.Forms.UserControl
    {
        // Supports sorting of the columns
        private int                     m_iColumn;
        private SortOrder               m_eSortOrder;
        private Type[]                  m_oTypes;

        /// <summary>
        /// Each row's Tag holds the XMLField to export. Column 2 shows that field's Name and has to
        /// be kept equal to it.
        /// </summary>
        private System.Windows.Forms.ListView listViewFields;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.ComponentModel.Container components;

        #region WINDOWS FORM INITIALIZATION
        /// <summary>
        /// Defaut Constructor
        /// </summary>
        public LineItemMasterExportXMLControl()
        {
            InitializeComponent();
        }
        #endregion

        #region PROPERTIES
        /// <summary>
        /// Initialize the Control
        /// Load all the Fields - Loads existing selected fields
        /// Initialize the sorting 
        /// </summary>
        /// <param name="CurrentFields">xpath field list of selected fields to export</param>
        public void Initialize(XMLFieldList CurrentFields)
        {
            // All rows must exist before LoadCurrentFields, which only checks and renames rows it
            // can find.
            LoadLineItemMasterFields();
            LoadCurrentFields(CurrentFields);
            // Starting on column 0 descending makes the simulated click below flip to ascending,
            // so the list opens sorted A to Z by field name.
            m_iColumn            = 0;
            m_eSortOrder        = SortOrder.Descending;

            // One entry per column, indexed by the clicked column, and all three compare as text.
            // A fourth column would need a fourth entry.
            m_oTypes = new Type[3];
            m_oTypes[0] = typeof(System.String);
            m_oTypes[1] = typeof(System.String);
            m_oTypes[2] = typeof(System.String);

            // Attached here rather than in InitializeComponent, so header clicks do nothing until
            // the type array exists.
            listViewFields.ColumnClick+=new ColumnClickEventHandler(listViewFields_ColumnClick);        
            listViewFields_ColumnClick( listViewFields, new ColumnClickEventArgs( 0 ) );        
       }

        /// <summary>
        /// The fields to export - this is what is saved when OK is clicked
        /// </summary>
        public XMLFieldList Fields
        {
            get
            {
                // Built fresh on every read from the checked rows, in the list's current sorted
                // order, so the export order follows the user's sort.
                XMLFieldList Fields = new XMLFieldList();

                foreach (ListViewItem lvi in this.listViewFields.Items)
                {
                    if (lvi.Checked)
                        Fields.Add((XMLField)lvi.Tag);
                }

                return Fields;
            }
        }
        #endregion

        #region WINDOWS FORM DESIGNER GENERATED CODE
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// 
        protected override void Dispose( bool disposing )
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }
		#endregion

		#region WINDOWS FORM DESIGNER GENERATED CODE
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeltaRia.LineItemMasterExportXMLControl));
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
			// LineItemMasterExportXMLControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.listViewFields);
			this.Name = "LineItemMasterExportXMLControl";
			this.ResumeLayout(false);

		}
		#endregion

		#region LOAD FIELDS
		/// <summary>
        /// Loads all the LineItemMaster fields for the Dealer XML Export from clsLineItemMaster
        /// </summary>
        private void LoadLineItemMasterFields()
        {
            // A blank instance is created only to reach its type. No property values are read.
            clsLineItemMaster item = new clsLineItemMaster();
            PropertyInfo[] properties = item.GetType().GetProperties();

            foreach (PropertyInfo prop in properties)
            {
                //find attributes that can be exported
                DealerXMLExportAttribute[] attributes = (DealerXMLExportAttribute[])prop.GetCustomAttributes(typeof(DealerXMLExportAttribute), false);

                // Only properties carrying exactly one DealerXMLExportAttribute with IsExportable
                // set become rows.
                if (attributes.Length == 1 && attributes[0].IsExportable)
                {
                    //check to see if this field needs special handling (check each possibility)
                    if (attributes[0].NeedsSpecialHandling)
                    {
                        // Matched case-insensitively, so the case labels must stay lowercase.
                        switch (prop.Name.ToLower())
                        {
                            case "unitconfiguration":
                                // Needs special handling but still gets a single ordinary row.
                                listViewFields.Items.Add(CreateListViewItem(prop.Name, attributes[0].Description, prop.Name, prop.Name, prop.Name));
                                break;
                            case "serializeddrawingprimes":
                                // One property expands into two rows, BMP and DXF, sharing its
                                // description. Their Data values "BMP" and "DXF" are what saved
                                // lists match on.
                                listViewFields.Items.Add(CreateListViewItem("BMP", attributes[0].Description, "BMP", "BMP", "BMP"));
                                listViewFields.Items.Add(CreateListViewItem("DXF", attributes[0].Description, "DXF", "DXF", "DXF"));
                                break;
                            default:
                                //this is not handled
                                Console.WriteLine(prop.Name);
                                break;
                        }
                    }
                    else
                    {
                        // The property name serves as the shown name, the default tag name and the
                        // matching key.
                        listViewFields.Items.Add(CreateListViewItem(prop.Name, attributes[0].Description, prop.Name, prop.Name, prop.Name));
                    }
                }
            }
        }

        /// <summary>
        /// Loads all the selected fields based on the xpath field list that's passed in
        /// The Control is setup to Export all the fields (if CurrentFields is null or if 
        /// there is no xml tag defintion for a xpath field - it shows as the quotename
        /// </summary>
        /// <param name="CurrentFields">The Field List to load</param>
        private void LoadCurrentFields(XMLFieldList CurrentFields)
        {
             // When CurrentFields is null nothing is checked and every row keeps its default tag
             // name.
             if (!(CurrentFields == null))
            {
                //Look in the list of fields to see the xpath and then the name of the xml node          
                foreach (XMLField Field in CurrentFields)
                {                    
                    foreach (ListViewItem lvi in listViewFields.Items)
                    {

                        // Matched on Data, never on Name, so a renamed tag still finds its row.
                        // Saved entries with no matching row are dropped, and only the first
                        // matching row is taken.
                        if (((XMLField)lvi.Tag).Data == Field.Data)
                        {
                            // Grid text and the tagged field get the same name, because Fields
                            // exports the Tag while users see the subitem. Example: a saved entry
                            // with Data "Price" and Name "UnitPrice" checks the Price row and
                            // shows UnitPrice in the third column.
                            lvi.SubItems[2].Text = Field.Name;
                            ((XMLField)lvi.Tag).Name = Field.Name;
                            lvi.Checked = true;
                            break;
                        }                        
                    }                    
                }
            }
        }

        /// <summary>
        /// Creates a ListViewItem to add to the list of fields 
        /// This facilitates knowing the field - the descriptive name - the name when
        /// its put into the XML output
        /// Tag - is the name used inside the report itself
        /// </summary>
        /// <param name="FieldName">Name User uses to reference</param>
        /// <param name="Description">Descriptive name to be displayed in grid</param>
        /// <param name="ExportName">Name as is displayed in the grid</param>
        /// <param name="XmlName">Name as tagged in the output XML </param>
        /// <param name="XmlData">Name as tagged in the output XML - Same as XmlName - they were seperated at some point for Master/Quote</param>
        /// <returns></returns>
        private ListViewItem CreateListViewItem(string FieldName, string Description, string ExportName, string XmlName, string XmlData)
        {
            ListViewItem Item = new ListViewItem();

            // Text is column 0, so the two subitems land at indexes 1 and 2. SubItems[2] elsewhere
            // relies on this order.
            Item.Text = FieldName;
            Item.SubItems.Add(Description);
            Item.SubItems.Add(ExportName);

           XMLField Field = new XMLField();

            Item.Tag = Field;
            Field.Name = XmlName;
            Field.Data = XmlData;

            return Item;
        }
        #endregion

        #region LISTVIEW COLUMN SORTING
        /// <summary>
        /// Support sorting of the columns
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void listViewFields_ColumnClick( object sender, ColumnClickEventArgs e )
        {
            // Type is fetched before the column state changes. e.Column must be below the length
            // of m_oTypes.
            Type type = m_oTypes[e.Column];
            // A new column always starts ascending, and clicking the same column again toggles the
            // direction.
            if( e.Column != m_iColumn )
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else if( m_eSortOrder == SortOrder.Ascending )
            {
                m_eSortOrder = SortOrder.Descending;
            }
            else
            {
                m_eSortOrder = SortOrder.Ascending;
            }
            // Assigning a new comparer re-sorts the list immediately.
            listViewFields.ListViewItemSorter = new ListViewItemComparer( e.Column, m_eSortOrder, type );    
        }
        #endregion

        #region EDIT CONTEXT MENU
        /// <summary>
        /// Allows editing of the name of the field when it exists in the Report
        /// 
        /// Doesn't check against the reserved words
        /// </summary>
        private void menuItem1_Click(object sender, System.EventArgs e)
        {
            // MultiSelect is off, so at most one row is selected. With none selected the menu does
            // nothing.
            if (listViewFields.SelectedItems.Count == 1)
            {                
                // The dialog opens with the row's current export name.
                FormExportName feName = new FormExportName(this.ParentForm.Icon, listViewFields.SelectedItems[0].SubItems[2].Text);

                if (feName.ShowDialog(this) == DialogResult.OK)
                {
                    // The rename keeps grid and Tag in step but does not check the row. Nothing
                    // here stops two rows from sharing one name.
                    listViewFields.SelectedItems[0].SubItems[2].Text = feName.XMLName;
                    ((XMLField)listViewFields.SelectedItems[0].Tag).Name = feName.XMLName;
                 }
            }
        }
        #endregion
    }
}
