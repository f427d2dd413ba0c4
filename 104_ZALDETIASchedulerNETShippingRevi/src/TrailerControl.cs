/*
 * A WinForms user control that lists trailers (Truck objects) for a chosen shipping branch and
 * lets the user add, edit or delete them through a toolbar. After construction, Initialize must be
 * called with the application object and data access. It fills the branch combo box, loads the
 * trucks for the selected branch, resets the sort state, fills the list and applies the user's
 * permissions. Changing the branch or saving from the dialog reloads the list from the data access
 * layer. A delete only removes the truck from the cached TruckList and redraws the list.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET.ShippingRevised.Properties;
using System.ComponentModel;
using System.Drawing.Printing;
using System.Data.SqlClient;
using SortOrder = System.Windows.Forms.SortOrder;


namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class TrailerControl : UserControl
    {
        /// <summary>
        /// Column positions match the order in which PopulateListView adds sub-items and the order
        /// of the m_oTypes entries.
        /// </summary>
        private const int NAME_COL = 0;
        private const int VIN_NUMBER_COL = 1;
        private const int PLATE_NUMBER_COL = 2;
        private const int SIZE_COL = 3;
        private const int TYPE_COL = 4;
        private const int CAPACITY_COL = 5;
        private const int AREA_CAPACITY_COL = 6;
        private const int BRANCH_COL = 7;

        /// <summary>
        /// Permission flags start false, so all three buttons stay disabled until SetUserSecurity
        /// grants them. m_bbtnEdit also controls whether activating a row opens the editor.
        /// </summary>
        private bool m_bbtnAdd = false;
        private bool m_bbtnEdit = false;
        private bool m_bbtnDelete = false;
        
		private clsApplicationObject m_clsAppObject = null;
        private BaseDataAccess m_oDataAccess = null;
        private TruckList m_alTrucks = null;

        /// <summary>
        /// Sort state: the last column clicked, its direction, and the value type of each column,
        /// which is handed to the comparer.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
        private Type[] m_oTypes;

        private ToolStrip ToolStrip1;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private ColumnHeader columnHeader3;
        private ColumnHeader columnHeader4;
        private ColumnHeader columnHeader5;
        private ColumnHeader columnHeader6;
        private ListView lvTrailers;
        private ToolStripButton btnAdd;
        private ToolStripButton btnEdit;
        private ToolStripButton btnDelete;
        private ColumnHeader columnHeader7;
        private ColumnHeader columnHeader8;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripLabel tslblBranch;
        private ToolStripComboBox tscboBranch;

        private System.ComponentModel.Container components = null;

        public TrailerControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// The order matters: PopulateBranches must run before GetAllTrucks because the truck query
        /// reads the combo box's SelectedValue.
        /// </summary>
        public void Initialize(clsApplicationObject ClsAppObject, BaseDataAccess dataAccess)
        {
            m_clsAppObject = ClsAppObject;
            m_oDataAccess = dataAccess;


            PopulateBranches();

            // When the "<All>" row is selected, the branch argument is "0" under the FENMERO
            // schema, or the empty-Guid string otherwise.
            m_alTrucks = m_oDataAccess.GetAllTrucks(tscboBranch.ComboBox.SelectedValue.ToString());

            InitializeListView();

            PopulateListView();

            SetUserSecurity();
        }


        /// <summary>
        /// Applies the current flags first, then reads the three permission keys and applies them
        /// again. If there is no application object, every flag stays false and all buttons remain
        /// disabled.
        /// </summary>
        private void SetUserSecurity()
        {
            SetSecurityToControl();
            if (m_clsAppObject != null)
            {
                m_bbtnAdd = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpAddTrail");
                m_bbtnEdit = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpEditTrail");
                m_bbtnDelete = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPShpDeleteTrail");
            }
            SetSecurityToControl();

        }


        private void SetSecurityToControl()
        {
            btnAdd.Enabled = m_bbtnAdd;
            btnEdit.Enabled = m_bbtnEdit;
            btnDelete.Enabled = m_bbtnDelete;

        }
        /// <summary>
        /// Reloads the trucks for the currently selected branch and rebuilds the rows. The sort
        /// column and direction are left as they were.
        /// </summary>
        public void RefreshControl()
        {
            //Get Fresh List From DB
            m_alTrucks = m_oDataAccess.GetAllTrucks(tscboBranch.ComboBox.SelectedValue.ToString());
            PopulateListView();
        }

        #region ListView related council

        private void InitializeListView()
        {
            // Sorting starts on column 0 ascending, so the first click on Name switches it to
            // descending.
            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;
            // One entry per list column, indexed by the column number from ColumnClick. Weight
            // capacity is recorded as Double and area capacity as decimal.
            m_oTypes = new Type[8];
            m_oTypes[0] = typeof(string);
            m_oTypes[1] = typeof(string);
            m_oTypes[2] = typeof(string);
            m_oTypes[3] = typeof(string);
            m_oTypes[4] = typeof(string);
            m_oTypes[5] = typeof(Double);
            m_oTypes[6] = typeof(decimal);
            m_oTypes[7] = typeof(string);;



            lvTrailers.BeginUpdate();
            lvTrailers.Items.Clear();
            lvTrailers.EndUpdate();
        }

        /// <summary>
        /// Rebuilds every row from m_alTrucks. Each row's Tag holds its Truck so that edit and
        /// delete can recover the object behind the selection.
        /// </summary>
        private void PopulateListView()
        {
            lvTrailers.BeginUpdate();
            lvTrailers.Items.Clear();

            if (m_alTrucks.Count > 0)
            {
                ListViewItem item;
                Truck oTruck;
                for (int i = 0; i < m_alTrucks.Count; i++)
                {
                    oTruck = (Truck)m_alTrucks[i];
                    item = new ListViewItem(oTruck.Name);
                    item.SubItems.Add(oTruck.VinNumber);
                    item.SubItems.Add(oTruck.PlateNumber);
                    item.SubItems.Add(oTruck.Size);
                    item.SubItems.Add(oTruck.Type);
                    item.SubItems.Add(oTruck.Capacity.ToString());
                    item.SubItems.Add(oTruck.AreaCapacity.ToString());
                    item.SubItems.Add(oTruck.BranchName);
                    item.Tag = oTruck;
                    lvTrailers.Items.Add(item);
                }
            }

            lvTrailers.EndUpdate();
        }
        #endregion

        /*
         * This function is called to fetch all parent branches into the combobox
         **/
        private void PopulateBranches()
        {
            // If the user has no default parent branch, an "<All>" row is inserted at the top.
            // With a default, the list is bound unchanged and the default is selected instead.
            DataSet dsBranches = m_oDataAccess.GetUserParentBranches(m_clsAppObject.User.UserID);
            //Add new row for All
            if (m_clsAppObject.User.ParentBranchDefault == null)
            {
                DataRow drow = dsBranches.Tables[0].NewRow();
                drow["Name"] = "<All>";
                if (m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema)
                {
                    drow["BranchID"] = "0";
                }
                else
                {
                    drow["BranchID"] = Guid.Empty.ToString();
                }

                dsBranches.Tables[0].Rows.InsertAt(drow, 0);
            }

            // Bind the parent branches data to the combobox
            this.tscboBranch.ComboBox.DataSource = dsBranches.Tables[0];
            this.tscboBranch.ComboBox.DisplayMember = "Name";
            this.tscboBranch.ComboBox.ValueMember = "BranchID";

            

            
            // Make the parentBranch as selected
            if (m_clsAppObject.User.ParentBranchDefault != null)
            {
                // The SelectedIndexChanged handler is attached after binding and after the default
                // is selected, so it runs only for later selection changes.
                tscboBranch.ComboBox.SelectedValue = m_clsAppObject.User.ParentBranchDefault;
            }


            // Add the event handler
            tscboBranch.SelectedIndexChanged += new EventHandler(tscboBranch_SelectedIndexChanged);

            // If no default matched a row, the first row is selected, which is "<All>" when one
            // was inserted.
            if (tscboBranch.ComboBox.SelectedValue == null)
            {
                tscboBranch.ComboBox.SelectedIndex = 0;
            }

        }

        private void AddTrailer()
        {
            // The dialog fills this empty Truck. Only if it returns OK is the truck saved with
            // AddSmartTruck and the list reloaded; cancelling discards it.
            Truck oTruck = new Truck();
            if (m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema)
            {
                // Under the FENMERO schema a new truck starts with id 0.
                oTruck.ID = 0;
            }

            AddEditTrailer oForm = new AddEditTrailer();
            oForm.Initialize(oTruck,false, m_oDataAccess.GetUserParentBranches(m_clsAppObject.User.UserID),m_clsAppObject.User.ParentBranchDefault, m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
            DialogResult oResult = oForm.ShowDialog(this);
            if (oResult == DialogResult.OK)
            {
                m_oDataAccess.AddSmartTruck(oTruck);
                RefreshControl();
            }
        }

        private void EditTrailer()
        {
            if (lvTrailers.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem item = lvTrailers.SelectedItems[0];
            Truck oTruck = (Truck)item.Tag;
            // Editing works on a clone, so cancelling the dialog leaves the listed Truck
            // untouched. On OK the clone is saved through the same AddSmartTruck call used for new
            // trailers.
            Truck oClonedTruck = oTruck.CloneMe();
            
            AddEditTrailer oForm = new AddEditTrailer();
            oForm.Initialize(oClonedTruck, true, m_oDataAccess.GetUserParentBranches(m_clsAppObject.User.UserID), m_clsAppObject.User.ParentBranchDefault, m_oDataAccess.SchedulerConfiguration.UseFENMEROSchema);
            DialogResult oResult = oForm.ShowDialog(this);
            if (oResult == DialogResult.OK)
            {
                m_oDataAccess.AddSmartTruck(oClonedTruck);
                RefreshControl();
            }

        }

        /// <summary>
        /// Acts only on the first selected row and only after a Yes answer. It removes the truck
        /// from the database and from the cached list, then redraws without querying again.
        /// </summary>
        private void DeleteTrailer()
        {
            if (lvTrailers.SelectedItems.Count <= 0)
            {
                return;
            }
            ListViewItem item = lvTrailers.SelectedItems[0];
            Truck oTruck = (Truck)item.Tag;

            DialogResult oResult = ZALDETIABox.Show("Do you want to delete Trailer - " + oTruck.Name + " ?", "Warning",MessageBoxButtons.YesNo);
            
            if (oResult == DialogResult.Yes)
            {
                m_oDataAccess.DeleteTruck(oTruck);
                m_alTrucks.Remove(oTruck);
                PopulateListView();
            }
        }
  
        private void InitializeComponent()
        {
            this.ToolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnAdd = new System.Windows.Forms.ToolStripButton();
            this.btnEdit = new System.Windows.Forms.ToolStripButton();
            this.btnDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tslblBranch = new System.Windows.Forms.ToolStripLabel();
            this.tscboBranch = new System.Windows.Forms.ToolStripComboBox();
            this.lvTrailers = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.ToolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ToolStrip1
            // 
            this.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.ToolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAdd,
            this.btnEdit,
            this.btnDelete,
            this.toolStripSeparator1,
            this.tslblBranch,
            this.tscboBranch});
            this.ToolStrip1.Location = new System.Drawing.Point(0, 0);
            this.ToolStrip1.Name = "ToolStrip1";
            this.ToolStrip1.Size = new System.Drawing.Size(711, 25);
            this.ToolStrip1.TabIndex = 4;
            // 
            // btnAdd
            // 
            this.btnAdd.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPNew;
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(46, 22);
            this.btnAdd.Text = "Add";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnEdit
            // 
            this.btnEdit.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPEdit;
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(45, 22);
            this.btnEdit.Text = "Edit";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Image = global::ZALDETIA.SchedulerNET.ShippingRevised.Properties.Resources.XPDelete;
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(58, 22);
            this.btnDelete.Text = "Delete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // tslblBranch
            // 
            this.tslblBranch.Name = "tslblBranch";
            this.tslblBranch.Size = new System.Drawing.Size(93, 22);
            this.tslblBranch.Text = "  Shipping Branch:";
            // 
            // tscboBranch
            // 
            this.tscboBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscboBranch.Name = "tscboBranch";
            this.tscboBranch.Size = new System.Drawing.Size(121, 25);
            // 
            // lvTrailers
            // 
            this.lvTrailers.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8});
            this.lvTrailers.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lvTrailers.FullRowSelect = true;
            this.lvTrailers.Location = new System.Drawing.Point(0, 25);
            this.lvTrailers.Name = "lvTrailers";
            this.lvTrailers.Size = new System.Drawing.Size(711, 495);
            this.lvTrailers.TabIndex = 5;
            this.lvTrailers.UseCompatibleStateImageBehavior = false;
            this.lvTrailers.View = System.Windows.Forms.View.Details;
            this.lvTrailers.ItemActivate += new System.EventHandler(this.lvTrailers_ItemActivate);
            this.lvTrailers.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvTrailers_ColumnClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Name";
            this.columnHeader1.Width = 100;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "VIN #";
            this.columnHeader2.Width = 100;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Plate #";
            this.columnHeader3.Width = 80;
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "Size";
            this.columnHeader4.Width = 80;
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "Type";
            this.columnHeader5.Width = 80;
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "Weight Capacity";
            this.columnHeader6.Width = 100;
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "Area Capacity";
            this.columnHeader7.Width = 90;
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Shipping Branch";
            this.columnHeader8.Width = 90;
            // 
            // TrailerControl
            // 
            this.Controls.Add(this.lvTrailers);
            this.Controls.Add(this.ToolStrip1);
            this.Name = "TrailerControl";
            this.Size = new System.Drawing.Size(711, 520);
            this.ToolStrip1.ResumeLayout(false);
            this.ToolStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
  
        /// <summary>
        /// Activating a row by double-click or Enter opens the editor only when the edit permission
        /// was granted, matching the Edit button's enabled state.
        /// </summary>
        private void lvTrailers_ItemActivate(object sender, EventArgs e)
        {
            if (m_bbtnEdit == false)
            {
                return;
            }
            EditTrailer();
        }

        /// <summary>
        /// Clicking a new column sorts it ascending, and clicking the same column again flips the
        /// direction. For example, clicking Size gives ascending and clicking Size again gives
        /// descending.
        /// </summary>
        private void lvTrailers_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            Type oType;
            oType = m_oTypes[e.Column];
            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eSortOrder == SortOrder.Ascending)
                {
                    m_eSortOrder = SortOrder.Descending;
                }
                else
                {
                    m_eSortOrder = SortOrder.Ascending;
                }
            }
            // Assigning a new comparer makes the ListView re-sort its items at once using the
            // chosen column, direction and type.
            lvTrailers.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, oType);
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            this.AddTrailer();
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            this.EditTrailer();
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            this.DeleteTrailer();
        }

        /// <summary>
        /// Any branch change reloads the trailers for the newly selected branch.
        /// </summary>
        private void tscboBranch_SelectedIndexChanged(object sender, EventArgs e)
        {
            RefreshControl();
        }
    }
}
