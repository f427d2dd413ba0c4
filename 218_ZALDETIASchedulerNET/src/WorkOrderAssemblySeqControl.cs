/*
 * A Windows Forms user control that lists the assembly sequences of one work order in a sortable
 * detail view and offers Rework, Rush and Edit on them from a context menu. A host must call
 * Initialize first. It stores the data-access objects and configuration, fills the work-order
 * combo unless the control is read-only, builds the per-column sort types and applies the user's
 * edit permission to the menu items. Selecting a work order stores its ID and calls
 * LoadAssemblySeq, which rebuilds the list and keeps each sequence object in its item's Tag. The
 * menu handlers read those Tags, run a dialog or confirmation, call the data layer and then reload
 * the list for the sequence's assembly.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Summary description for WorkOrderAssemblySeqControl.
    /// </summary>
    public class WorkOrderAssemblySeqControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Edit permission flag. It starts false, so the first SetSecurityToControl call disables
        /// all three menu items until GetUserSecurity grants the right.
        /// </summary>
        private bool m_bItemEditWO = false;

        // Application object and database object
        private clsApplicationObject m_clsAppObject = null;

        // Sorting Variables
        private int m_iColumn = 0;
        private System.Windows.Forms.SortOrder m_eSortOrder = System.Windows.Forms.SortOrder.Ascending;
        /// <summary>
        /// One type per list column, indexed by column number and handed to ListViewItemComparer so
        /// it can compare sub-item text. Initialize fills it before it attaches the column-click
        /// handler, so the array exists before any click reaches it.
        /// </summary>
        private System.Type[] m_oTypes = null;

        // Work Order Edit data access class
        private WorkOrderEditDataAccess m_oDA = null;
        private BaseDataAccess m_oDataAccess = null;
        private SchedulerConfiguration m_oConfig = null;
        /// <summary>
        /// IDs are held as strings so that the integer keys of the FENMERO schema and the GUID keys
        /// of the other schema can both be compared as text, for example against
        /// oProd.ID.ToString() in LoadWorkOrders.
        /// </summary>
        private string m_sWorkOrderID = Guid.Empty.ToString();
        private Guid m_gLineItemID = Guid.Empty;
        private string m_sAssemblyID = Guid.Empty.ToString();
        /// <summary>
        /// Set only by the seven-argument Initialize before it delegates, so calling the
        /// six-argument overload alone leaves the control editable.
        /// </summary>
        private bool m_ReadOnly = false;

        #region WinForm Designer Variables

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ComboBox comboWorkOrder;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem menuItemRework;
        private System.Windows.Forms.ColumnHeader chSequenceNumber;
        private System.Windows.Forms.ColumnHeader chSpecialOrder;
        private System.Windows.Forms.ColumnHeader chRework;
        private System.Windows.Forms.ColumnHeader chReworkCode;
        private System.Windows.Forms.ColumnHeader chReworkComment;
        private System.Windows.Forms.ColumnHeader chReworkCause;
        private System.Windows.Forms.ColumnHeader chRush;
        private System.Windows.Forms.ColumnHeader chReject;
        private System.Windows.Forms.ColumnHeader chNote1;
        private System.Windows.Forms.ColumnHeader chNote2;
        private System.Windows.Forms.ColumnHeader chEmployee;
        private System.Windows.Forms.MenuItem menuItemRush;
        private System.Windows.Forms.MenuItem menuItemEdit;

        #endregion
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public WorkOrderAssemblySeqControl()
        {
            // Only builds the child controls. No data is loaded until Initialize supplies the
            // data-access objects and configuration.
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if(disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

   
        /// <summary>
        /// This function should be called before any other functions are called. This particularly sets the security.
        /// </summary>
        /// <param name="clsAppObject"></param>
        /// <param name="DA"></param>
        /// <param name="LineItemID"></param>
        /// <param name="DataAccess"></param>
        /// <param name="config"></param>
        public void Initialize(clsApplicationObject clsAppObject, WorkOrderEditDataAccess DA, 
								Guid LineItemID, BaseDataAccess DataAccess, SchedulerConfiguration config, string WorkOrderID) 
        {
            // These references are used by every later handler, so none of the loading or menu
            // code can run before this assignment.
            m_clsAppObject = clsAppObject;
            m_oDataAccess  = DataAccess;
            m_oConfig      = config;
            m_oDA          = DA;
            m_gLineItemID = LineItemID;
            // The FENMERO schema keys assemblies by an integer, so "0" stands for no assembly there,
            // while the other schema uses the empty GUID; LoadAssemblySeq receives whichever form
            // applies.
            if (m_oConfig.UseFENMEROSchema) 
                m_sAssemblyID = "0";
            else
                m_sAssemblyID = Guid.Empty.ToString();
                
            m_sWorkOrderID = WorkOrderID;

            // The read-only layout hides the work-order panel, removes the context menu, moves the
            // list panel up by 75 pixels and hides four columns by giving them zero width. No work
            // orders are loaded on this path, so the host has to call LoadAssemblySeq itself to
            // fill the list.
            if (m_ReadOnly == false) 
                LoadWorkOrders();
			else 
            {
                this.panel1.Visible = false;
                this.listView1.ContextMenu = null;
                this.panel2.Top -= 75;
                chNote1.Width = 0;
                chNote2.Width = 0;
                chSpecialOrder.Width = 0;
                chRush.Width = 0;
            } 

            // Set up sort data
            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;
            // Eleven entries, one for each of the eleven columns added in InitializeComponent and
            // in the same order. For example, index 0 is Sequence Number compared as int, and
            // index 6 is Rush compared as bool. A new column needs a matching entry here, or the
            // lookup in listView1_ColumnClick will index past the end.
            m_oTypes = new Type[11];
            m_oTypes[0] = typeof(int);
            m_oTypes[1] = typeof(bool);
            m_oTypes[2] = typeof(bool);
            m_oTypes[3] = typeof(string);
            m_oTypes[4] = typeof(string);
            m_oTypes[5] = typeof(string);
            m_oTypes[6] = typeof(bool);
            m_oTypes[7] = typeof(bool);
            m_oTypes[8] = typeof(string);
            m_oTypes[9] = typeof(string);
            m_oTypes[10] = typeof(string);

            listView1.ColumnClick += new ColumnClickEventHandler(listView1_ColumnClick);
            // Runs last, so the menu items end up reflecting the user's permission whichever
            // branch ran above.
            SetUserSecurity();
		}

        /// <summary>
        /// This function should be used when security but setting readOnly or not is required
        /// </summary>
        /// <param name="clsAppObject"></param>
        /// <param name="DA"></param>
        /// <param name="LineItemID"></param>
        /// <param name="DataAccess"></param>
        /// <param name="config"></param>
        /// <param name="WorkOrderID"></param>
        /// <param name="readOnly"></param>
        public void Initialize(clsApplicationObject clsAppObject, WorkOrderEditDataAccess DA, 
								Guid LineItemID, BaseDataAccess DataAccess, SchedulerConfiguration config,
									string WorkOrderID, bool ReadOnly)
        {
            m_ReadOnly = ReadOnly;
            Initialize(clsAppObject, DA, LineItemID, DataAccess, config, WorkOrderID);
        }

        /// <summary>
        /// Only loads the assemblies. Please call the initalize method before calling this method
        /// </summary>
        public void LoadAssemblySeq(string AssemblyID)
        {
            // Stored so that a later work-order change in the combo reloads the same assembly.
            m_sAssemblyID = AssemblyID;
            listView1.BeginUpdate();
            // Removing the sorter before the items are added means the reloaded list shows rows in
            // the order the data layer returns them, until the next column click installs a new
            // comparer.
            listView1.ListViewItemSorter = null;
            listView1.Items.Clear();
            // The query combines the currently selected work order with the given assembly. Under
            // the FENMERO schema, "0" is the no-assembly value set in Initialize; otherwise it is
            // the empty GUID.
            ZALDETIAAssemblySeqList ASIassemblyList = m_oDA.GetAllAssemblySeqForEdit(m_sWorkOrderID, AssemblyID);
            foreach(ZALDETIAAssemblySeq oSeq in ASIassemblyList)
            {
                ListViewItem item = new ListViewItem();
                // The sub-items are added in column order, and that order must match both the
                // header order and m_oTypes. Otherwise sorting would parse, for example, a comment
                // string as a bool.
                item.Text = oSeq.SequenceNumber.ToString();
                item.SubItems.Add(oSeq.SpecialOrder.ToString());
                item.SubItems.Add(oSeq.Rework.ToString());
                item.SubItems.Add(oSeq.ReworkCodeName.ToString());
                item.SubItems.Add(oSeq.ReworkComment);
                item.SubItems.Add(oSeq.ReworkCause);
                item.SubItems.Add(oSeq.Rush.ToString());
                item.SubItems.Add(oSeq.Reject.ToString());
                item.SubItems.Add(oSeq.Note1);
                item.SubItems.Add(oSeq.Note2);
                item.SubItems.Add(oSeq.EmployeeName);
                // The whole sequence object is kept on the item, and the context menu and edit
                // handlers cast Tag back to ZALDETIAAssemblySeq, so every item added here must
                // carry one.
                item.Tag = oSeq;
                listView1.Items.Add(item);
		    }
            listView1.EndUpdate();
        }

        /// <summary>
        /// This function will update the group box text
        /// </summary>
        /// <param name="text">Title of the group box</param>
        public void UpdateGroupBoxText(string text) 
        {
            // An empty string leaves the current title in place, which is "Assembly Sequences"
            // from the designer unless it was changed earlier.
            if (text.Length > 0)
                groupBox1.Text = text;
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.listView1 = new System.Windows.Forms.ListView();
            this.chSequenceNumber = new System.Windows.Forms.ColumnHeader();
            this.chSpecialOrder = new System.Windows.Forms.ColumnHeader();
            this.chRework = new System.Windows.Forms.ColumnHeader();
            this.chReworkCode = new System.Windows.Forms.ColumnHeader();
            this.chReworkComment = new System.Windows.Forms.ColumnHeader();
            this.chReworkCause = new System.Windows.Forms.ColumnHeader();
            this.chRush = new System.Windows.Forms.ColumnHeader();
            this.chReject = new System.Windows.Forms.ColumnHeader();
            this.chNote1 = new System.Windows.Forms.ColumnHeader();
            this.chNote2 = new System.Windows.Forms.ColumnHeader();
            this.chEmployee = new System.Windows.Forms.ColumnHeader();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.menuItemRework = new System.Windows.Forms.MenuItem();
            this.menuItemRush = new System.Windows.Forms.MenuItem();
            this.menuItemEdit = new System.Windows.Forms.MenuItem();
            this.panel1 = new System.Windows.Forms.Panel();
            this.comboWorkOrder = new System.Windows.Forms.ComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                    this.panel2,
                                                                                    this.panel1});
            this.groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(720, 312);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Assembly Sequences";
            // 
            // panel2
            // 
            this.panel2.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                 this.listView1});
            this.panel2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel2.Location = new System.Drawing.Point(3, 56);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(714, 253);
            this.panel2.TabIndex = 2;
            // 
            // listView1
            // 
            this.listView1.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
                                                                                        this.chSequenceNumber,
                                                                                        this.chSpecialOrder,
                                                                                        this.chRework,
                                                                                        this.chReworkCode,
                                                                                        this.chReworkComment,
                                                                                        this.chReworkCause,
                                                                                        this.chRush,
                                                                                        this.chReject,
                                                                                        this.chNote1,
                                                                                        this.chNote2,
                                                                                        this.chEmployee});
            this.listView1.ContextMenu = this.contextMenu1;
            this.listView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listView1.FullRowSelect = true;
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(714, 253);
            this.listView1.TabIndex = 1;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // chSequenceNumber
            // 
            this.chSequenceNumber.Text = "Sequence Number";
            this.chSequenceNumber.Width = 107;
            // 
            // chSpecialOrder
            // 
            this.chSpecialOrder.Text = "Special Order";
            this.chSpecialOrder.Width = 80;
            // 
            // chRework
            // 
            this.chRework.Text = "Rework";
            // 
            // chReworkCode
            // 
            this.chReworkCode.Text = "Rework Code";
            this.chReworkCode.Width = 92;
            // 
            // chReworkComment
            // 
            this.chReworkComment.Text = "Rework Comment";
            this.chReworkComment.Width = 120;
            // 
            // chReworkCause
            // 
            this.chReworkCause.Text = "Rework Cause";
            this.chReworkCause.Width = 100;
            // 
            // chRush
            // 
            this.chRush.Text = "Rush";
            // 
            // chReject
            // 
            this.chReject.Text = "Reject";
            // 
            // chNote1
            // 
            this.chNote1.Text = "Note 1";
            // 
            // chNote2
            // 
            this.chNote2.Text = "Note 2";
            // 
            // chEmployee
            // 
            this.chEmployee.Text = "Employee";
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
                                                                                         this.menuItemRework,
                                                                                         this.menuItemRush,
                                                                                         this.menuItemEdit});
            this.contextMenu1.Popup += new System.EventHandler(this.contextMenu1_Popup);
            // 
            // menuItemRework
            // 
            this.menuItemRework.Index = 0;
            this.menuItemRework.Text = "Rework";
            this.menuItemRework.Click += new System.EventHandler(this.menuItemRework_Click);
            // 
            // menuItemRush
            // 
            this.menuItemRush.Index = 1;
            this.menuItemRush.Text = "Rush";
            this.menuItemRush.Click += new System.EventHandler(this.menuItemRush_Click);
            // 
            // menuItemEdit
            // 
            this.menuItemEdit.Index = 2;
            this.menuItemEdit.Text = "Edit";
            this.menuItemEdit.Click += new System.EventHandler(this.menuItemEdit_Click);
            // 
            // panel1
            // 
            this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                 this.comboWorkOrder,
                                                                                 this.label1});
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(3, 16);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(714, 40);
            this.panel1.TabIndex = 1;
            // 
            // comboWorkOrder
            // 
            this.comboWorkOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboWorkOrder.Location = new System.Drawing.Point(88, 8);
            this.comboWorkOrder.Name = "comboWorkOrder";
            this.comboWorkOrder.Size = new System.Drawing.Size(256, 21);
            this.comboWorkOrder.TabIndex = 8;
            this.comboWorkOrder.SelectedIndexChanged += new System.EventHandler(this.comboWorkOrder_SelectedIndexChanged);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(72, 16);
            this.label1.TabIndex = 7;
            this.label1.Text = "Work Order :";
            this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // WorkOrderAssemblySeqControl
            // 
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.groupBox1});
            this.Name = "WorkOrderAssemblySeqControl";
            this.Size = new System.Drawing.Size(720, 312);
            this.groupBox1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        #region General private functions
        /// <summary>
        /// Sets the user security
        /// </summary>
        private void SetUserSecurity() 
        {
            // With no application object nothing is changed, so the menu items keep their designer
            // state, which is enabled by default for MenuItem.
            if (m_clsAppObject != null) 
            {
                // Set Security to False by default
                SetSecurityToControl();
                
                
                // The "MPEditWO" permission is looked up for the current user, and that single
                // result governs Rework, Rush and Edit together.
                m_bItemEditWO  = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPEditWO");
                
                // Load the Security to Control
                SetSecurityToControl();
            }
        }



        /// <summary>
        /// Set Security to the Control
        /// </summary>
        private void SetSecurityToControl()
        {
            // Only Enabled is set here. Visibility is decided separately in contextMenu1_Popup, so
            // an item can be shown yet disabled.
            menuItemRework.Enabled = this.m_bItemEditWO;
            menuItemRush.Enabled = this.m_bItemEditWO;
            menuItemEdit.Enabled = this.m_bItemEditWO;
        }



        /// <summary>
        /// This method loads all the work orders into the comboBox, and selects the first item
        /// </summary>
        private void LoadWorkOrders()
        {
            try
            {
                comboWorkOrder.BeginUpdate();
                comboWorkOrder.Items.Clear();
                
                // The list returned by GetAllWorkOrders is a NameIntList under the FENMERO schema and
                // a NameGUIDList otherwise, and the cast must match, as must the cast in
                // comboWorkOrder_SelectedIndexChanged.
                if (m_oConfig.UseFENMEROSchema) 
                {
                    // Each entry's ID is compared as text with the work order passed to
                    // Initialize, and a match is selected. Setting SelectedItem raises
                    // SelectedIndexChanged, which is what actually loads the sequences.
                    NameIntList arrWO =(NameIntList) m_oDA.GetAllWorkOrders(m_gLineItemID.ToString());
					foreach(NameInt oProd in arrWO) 
                    {
                        comboWorkOrder.Items.Add(oProd);
                        if (oProd.ID.ToString() == m_sWorkOrderID)
                            comboWorkOrder.SelectedItem = oProd;
                        
                    }
                } 
                else 
                {
                    ZALDETIA.CommonLibrary.NameValue.NameGUIDList arrWO = (ZALDETIA.CommonLibrary.NameValue.NameGUIDList) m_oDA.GetAllWorkOrders(m_gLineItemID.ToString());
					foreach(ZALDETIA.CommonLibrary.NameValue.NameGUID oProd in arrWO) 
                    {
                        comboWorkOrder.Items.Add(oProd);
                        if (oProd.ID.ToString() == m_sWorkOrderID)
                            comboWorkOrder.SelectedItem = oProd;
                        }
                }

                // When no entry matched, for instance because Initialize received the empty-GUID
                // string, the first work order is selected. That selection loads its sequences
                // through the same index-change event.
                if (comboWorkOrder.SelectedIndex == -1)
                    comboWorkOrder.SelectedIndex = 0;
                comboWorkOrder.EndUpdate();
            }
            catch (Exception oEx)
            {
                // Any loading failure is shown in the error dialog and not rethrown, so Initialize
                // still goes on to set up sorting and security.
                Errorhandler.ErrorHandler oError = new Errorhandler.ErrorHandler(oEx);
                oError.ShowDialog();
                oError.Dispose();
            }
        }
        #endregion

        #region REWORK functions
        /// <summary>
		/// This function is used to rework the assembly.
		/// </summary>
		/// <param name="seq">Assembly Seq</param>
		/// <param name="ReworkCode">Rework Code Number</param>
		/// <param name="Comment">Rework Comment</param>
		/// <param name="Cause">Rework Cause</param>
		/// <param name="ProcessChildAssemblies">if true will rework all the child assembly </param>
		/// <returns>true after completing</returns>
		private bool ReworkAssembly(ZALDETIAAssemblySeq seq, int ReworkCode, string Comment, string Cause, bool ProcessChildAssemblies, string note1, string note2, bool reusePart, string EmployeeID, bool BackOrder) 
        {
            // Rework Assembly engine is made with store procedure. So by calling the store procedure it will process the rework and permissions required to do so
			return m_oDA.ReworkAssemblyWithStoreProcedure(seq, ReworkCode, Comment, Cause, ProcessChildAssemblies, note1, note2, m_gLineItemID.ToString(), reusePart, EmployeeID, m_clsAppObject.User.UserID.ToString(), BackOrder);
			// Let the excpetions propogate out
        }

        #endregion

        #region Events

        /// <summary>
        /// Trace: with column 0 sorted, clicking column 3 sorts it ascending, clicking column 3
        /// again sorts it descending, and a third click sorts it ascending. Assigning a new
        /// comparer makes the ListView re-sort at once.
        /// </summary>
        private void listView1_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // The compare type depends only on the clicked column index and is read before the
            // sort state is updated.
            Type oType = m_oTypes[e.Column];
            // Determine if clicked column is already the column that is being sorted.
            if ( e.Column != m_iColumn ) {
                // Set the sort column to the new column.
                m_iColumn = e.Column;
                // Set the sort order to ascending by default.
                m_eSortOrder = SortOrder.Ascending;
            }
            else {
                // Determine what the last sort order was and change it.
                if ( m_eSortOrder == SortOrder.Ascending )
                    m_eSortOrder = SortOrder.Descending;
                else
                    m_eSortOrder = SortOrder.Ascending;
            }
            // Call the sort method to manually sort.
            listView1.ListViewItemSorter = new ListViewItemComparer(e.Column, this.m_eSortOrder, oType);
        }

        private void comboWorkOrder_SelectedIndexChanged(object sender, System.EventArgs e)
        {
			// The cast must match the list type that LoadWorkOrders put into the combo for the
			// same schema setting.
			if (m_oConfig.UseFENMEROSchema) 
				m_sWorkOrderID = ((NameInt) comboWorkOrder.SelectedItem).ID.ToString();
			else
				m_sWorkOrderID = ((ZALDETIA.CommonLibrary.NameValue.NameGUID) comboWorkOrder.SelectedItem).ID.ToString();
				
            // Reloads with the stored assembly ID, so the assembly filter carries over when the
            // user switches work order.
            LoadAssemblySeq(m_sAssemblyID);
        }

        private void contextMenu1_Popup(object sender, System.EventArgs e)
        {
            // Starting at true means Rework and Rush stay hidden when nothing or several rows are
            // selected. They appear only for a single selected sequence that is not rejected.
            bool bReject = true;
            this.menuItemEdit.Visible = false;
            // Edit is offered whenever the list holds at least one item, independent of what is
            // selected.
            if (this.listView1.Items.Count > 0)
                this.menuItemEdit.Visible = true;
            if (listView1.SelectedItems.Count == 1)
            {
                bReject = ((ZALDETIAAssemblySeq) listView1.SelectedItems[0].Tag).Reject;
            }
            if (bReject == true)
            {
                this.menuItemRework.Visible = false;
                this.menuItemRush.Visible = false;
            }
            else
            {
                this.menuItemRework.Visible = true;
                this.menuItemRush.Visible = true;
            }
        }

        private void menuItemRework_Click(object sender, System.EventArgs e)
        {
            // Rework works on exactly one selected sequence. Any other selection count makes the
            // click do nothing.
            if (listView1.SelectedItems.Count == 1)
            {
                // Rework codes are fetched on every click. An empty list stops the action with a
                // setup warning instead of opening the dialog.
                ReworkCodeList ReworkCodes = m_oDA.GetAllReworkCodes();

                if (ReworkCodes.Count > 0)
                {
                    ZALDETIAAssemblySeq oSeq = (ZALDETIAAssemblySeq) listView1.SelectedItems[0].Tag;
                    // Passes null for the sequence argument, where the Edit handler passes the
                    // selected sequence.
                    FormReworkAssemblySeq oRework = new FormReworkAssemblySeq(this.ParentForm.Icon, m_oDA, oSeq.Status, oSeq.ReusePart, oSeq.Rework, null, ReworkCodes);
                    if (oRework.ShowDialog(this) == DialogResult.OK)
                    {
						System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
						// ReworkAssembly hands everything to the data layer's stored procedure,
						// together with the line item ID and the current user's ID. BackOrder is
						// always false from this menu.
						if (ReworkAssembly(oSeq, oRework.ReworkCode,
                                oRework.Comment, oRework.Cause, oRework.ProcessChildren,
								oRework.Note1, oRework.Note2, oRework.ReusePart, oRework.EmployeeID, false))
						{
							System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
							// Reloads using the sequence's own assembly ID, which also updates
							// m_sAssemblyID for later reloads.
							LoadAssemblySeq(oSeq.AssemblyID.ToString());
						}
						else
						{   
							System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
							ZALDETIABox.Show("An error has occured. No changes have been made", "Warning");
						}
                     }
                }
                else
                    ZALDETIABox.Show("No Rework Codes found. Please setup the Rework Codes to continue! \n\n" + 
                        "Notes: You can setup Rework Codes from Setup --> Rework Codes...", "Warning");
            }
        }

        #endregion

        #region RUSH WORK ORDER & ALL ITS ASSEMBLIES
        private void menuItemRush_Click(object sender, System.EventArgs e)
		{

			// Like Rework, Rush acts only on a single selected row.
			if (listView1.SelectedItems.Count==1)
			{
				try 
				{
					bool propagate=false;
					DialogResult rv=ZALDETIABox.Show("Do you want to mark this work order and all of its assemblies as rush?", "Rush Work Order",
						MessageBoxButtons.YesNo);
					// Answering No skips the rush call, and the handler only reloads the list.
					if (rv == DialogResult.Yes)
						propagate=true;
					else
						propagate=false;

					ZALDETIAAssemblySeq oSeq = (ZALDETIAAssemblySeq) listView1.SelectedItems[0].Tag;
					if (propagate)
					{
						// The work order is resolved from the sequence ID through the base data
						// access rather than taken from m_sWorkOrderID.
						string sWorkOrder= this.m_oDataAccess.GetWorkOrderIDForAssemblySequence(oSeq.AssemblySequenceID.ToString());
						this.m_oDataAccess.RushWorkOrder(sWorkOrder,true,true);
					}
					LoadAssemblySeq(oSeq.AssemblyID.ToString());
					
				}
				catch (ViewNotReadyException ex)
				{
					// Each of the five listed exception types is shown and the handler returns
					// without reloading. Exceptions of any other type propagate out of the click
					// handler.
					ExceptionHandler.ShowException(ex);
					return;
				}
				catch (UserNotPermittedException ex)
				{
					ExceptionHandler.ShowException(ex);
					return;
				}
				catch (LockViolationException ex)
				{
					ExceptionHandler.ShowException(ex);
					return;
				}
				catch (NetworkException ex)
				{
					ExceptionHandler.ShowException(ex);
					return;
				}
				catch (GeneralException ex)
				{
					ExceptionHandler.ShowException(ex);
					return;
				}

            }

		}
        #endregion

        #region EDIT Work Flow
        private void menuItemEdit_Click(object sender, EventArgs e)
        {
            // Unlike Rework and Rush, Edit accepts a multiple selection and updates every selected
            // sequence in one call.
            if (listView1.SelectedItems.Count <= 0)
                return;
            ReworkCodeList ReworkCodes = m_oDA.GetAllReworkCodes();

            if (ReworkCodes.Count > 0)
            {
                // Collects the Tag of every selected row. The dialog is seeded only from the first
                // selected sequence, but its values are applied to all of them.
                ZALDETIAAssemblySeqList updateList = new ZALDETIAAssemblySeqList();
                foreach (ListViewItem item in listView1.SelectedItems)
                {
                    if (item.Tag != null)
                        updateList.Add(item.Tag);
                }
                ZALDETIAAssemblySeq oSeq = (ZALDETIAAssemblySeq)listView1.SelectedItems[0].Tag;
                FormReworkAssemblySeq oRework = new FormReworkAssemblySeq(this.ParentForm.Icon, m_oDA, oSeq.Status, oSeq.ReusePart, oSeq.Rework, oSeq, ReworkCodes);
                if (oRework.ShowDialog(this) == DialogResult.OK)
                {
                    // The list is reloaded only when there is something to update and
                    // UpdateAssembly returns true. The cursor is reset to the default in both
                    // cases.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    // To reset the UpdateTime flag
                    if ((updateList.Count > 0) && (m_oDA.UpdateAssembly(updateList, oRework.ReworkCode, oRework.Comment, oRework.Cause, oRework.Note1, oRework.Note2, oRework.EmployeeID.ToString())))
                        LoadAssemblySeq(oSeq.AssemblyID.ToString());

                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                }
            }
            else
                ZALDETIABox.Show("No Rework Codes found. Please setup the Rework Codes to continue! \n\n" +
                    "Notes: You can setup Rework Codes from Setup --> Rework Codes...", "Warning");
        }
        #endregion
    }
}
