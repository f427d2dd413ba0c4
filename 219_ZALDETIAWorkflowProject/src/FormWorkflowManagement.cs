/*
 * Shows the configured workflows in a list that can be narrowed by order type, business segment
 * and a checked list of clients, and lets the user create, open, delete or pick one. The
 * constructor builds each filter from the application configuration, loading items from
 * RemoteDataAccessSQL for manufacturer users and from RemoteDataAccess otherwise. It then calls
 * DisplayWorkflows, which reloads every workflow and passes those that meet all active filters to
 * AddWorkflowToListView. Filter events, deletion and the edit dialog each end in another
 * DisplayWorkflows call. In selection mode the toolbar is hidden, and the caller reads the chosen
 * workflow from SelectedWorkflow after an OK result.
 */
using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{
    public class FormWorkflowManagement : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic handed to the help provider in the constructor, so the form's Help
        /// button and F1 open this topic.
        /// </summary>
        private string HELP_FILE_NAME = "CenterPoint.chm";
        private string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// True during construction and during the bulk check changes in btnSelectAll_Click and
        /// btnSelectNone_Click; the filter handlers return early while it is set, so filling combos
        /// and check states does not refresh the list at each step.
        /// </summary>
        private bool m_bLoading = true;
        private bool m_bManufacturer = false;
        private bool m_bCanConfigureWorkflow = false;
        /// <summary>
        /// In selection mode the form acts as a picker: the toolbar is hidden, Accept is shown and
        /// a double click accepts.
        /// </summary>
        private bool m_bSelectFromList = false;
        /// <summary>
        /// Workflow ID hidden in selection mode together with the workflows whose ParentID equals
        /// it; a value of 0 or less turns this exclusion off.
        /// </summary>
        private int m_iExceptThisInt = 0;
        /// <summary>
        /// Last workflow selected in lvWorkflows, returned by SelectedWorkflow.
        /// </summary>
        private Workflow m_oSelectedWorkflow;

        /// <summary>
        /// Client ID to display name, filled by EnableClients; DisplayWorkflows matches these names
        /// against the checked list box text, so the client filter works on names rather than IDs.
        /// </summary>
        private Dictionary<Guid, string> m_alClients;
        private BusinessSegmentList m_alBusinessSegments;
        private OrderTypeList m_alOrderTypes;
        clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// Replaced on each DisplayWorkflows call and after the edit dialog returns Yes;
        /// DoCheckAssociations compares against this list.
        /// </summary>
        private WorkflowList m_alWorkflows;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.GroupBox gbxWorkflows;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.ComboBox cmbxOrderType;
        private System.Windows.Forms.ComboBox cmbxBusSeg;
        private System.Windows.Forms.Label lblBusinessSegment;
        private System.Windows.Forms.Label lblOrderType;
        private System.Windows.Forms.GroupBox gbxClients;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel pnlClientsBtns;
        private System.Windows.Forms.Button btnSelectNone;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.Panel pnlWorkflows;
        private System.Windows.Forms.ListView lvWorkflows;
        private System.Windows.Forms.ColumnHeader columnName;
        private System.Windows.Forms.ToolStrip toolStripWorkflows;
        private System.Windows.Forms.ToolStripButton btnNew;
        private System.Windows.Forms.ToolStripButton btnEdit;
        private System.Windows.Forms.ToolStripButton btnDelete;
        private System.Windows.Forms.CheckedListBox chlbxClients;
        private System.Windows.Forms.GroupBox gbxFilters;
        private System.Windows.Forms.ToolStripButton btnViewHistory;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel pnlClients;
        private System.Windows.Forms.Panel pnlBusSeg;
        private System.Windows.Forms.Panel pnlOrderType;
        private System.Windows.Forms.Button btnAccept;

        #region Constructors
        public FormWorkflowManagement(clsApplicationObject appObject)
            : this(appObject, false, 0)
        {
        }

        public FormWorkflowManagement(clsApplicationObject appObject, bool selectFromList)
            : this(appObject, selectFromList, 0)
        {
        }

        /// <summary>
        /// exceptThisID only takes effect when selectFromList is true; the two shorter constructors
        /// pass false and 0.
        /// </summary>
        public FormWorkflowManagement(clsApplicationObject appObject, bool selectFromList, int exceptThisID)
        {
            InitializeComponent();

            // help provider
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

            // Help
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = this.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, this.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = appObject;
            m_bManufacturer = m_oAppObject.User.Manufacturer;
            // Configuring needs both the WorkflowConfigureWorkflow right and a manufacturer user;
            // without it New is disabled, Delete never enables and Edit is relabelled View.
            m_bCanConfigureWorkflow = m_oAppObject.User.ValidateSecurity("WorkflowConfigureWorkflow") && m_bManufacturer;
            m_bSelectFromList = selectFromList;
            m_iExceptThisInt = exceptThisID;

            // These calls must run before DisplayWorkflows, which reads the combo selections and
            // m_alClients. Their order also fixes the column order, which has to match the
            // sub-item order in AddWorkflowToListView: order type, business segment, then clients.
            EnableOrderTypes();
            EnableBusinessSegments();
            EnableClients();
            if (!m_oAppObject.AppConfig.WorkflowUseOrderTypes
                && !m_oAppObject.AppConfig.WorkflowUseBusinessSegments
                && !m_oAppObject.AppConfig.WorkflowUseClients)
            {
                // With none of the three filter dimensions enabled, the filter side is collapsed;
                // DisplayWorkflows also checks this state when deciding whether New stays enabled.
                splitPnlMain.Panel1Collapsed = true;
            }

            DisplayWorkflows();

            // Nothing is selected yet, so these stay off until lvWorkflows_SelectedIndexChanged
            // turns them on.
            btnEdit.Enabled = false;
            btnDelete.Enabled = false;
            btnViewHistory.Enabled = false;

            if (!m_bCanConfigureWorkflow)
            {
                btnNew.Enabled = false;
                btnEdit.Text = WorkflowProjectResource.Strings.View;
            }

            if (m_bSelectFromList)
            {
                toolStripWorkflows.Visible = false;
                btnClose.Text = WorkflowProjectResource.Strings.Cancel;
                this.Text = WorkflowProjectResource.Strings.SelectWorkflow;
            }
            else
            {
                btnAccept.Visible = false;
            }
            btnViewHistory.Visible = false;

            // From here on, filter changes refresh the list.
            m_bLoading = false;
        }
        #endregion Constructors

        #region Control Management
        /// <summary>
        /// Builds one row: the workflow name, then one sub-item per enabled dimension in the same
        /// order as the columns added by the Enable methods. The row's Tag keeps the Workflow so
        /// the edit, delete and selection handlers can read it back.
        /// </summary>
        private void AddWorkflowToListView(Workflow oWorkflow)
        {
            ListViewItem lviTemp = new ListViewItem(oWorkflow.Name);
            ListViewItem.ListViewSubItem lvsiTemp;
            string sTemp;
            StringBuilder oToolTip = new StringBuilder();

            if (m_oAppObject.AppConfig.WorkflowUseOrderTypes)
            {
                oToolTip.AppendLine(m_oAppObject.AppConfig.OrderTypeText + ":");
                // A workflow marked as default for order types applies to all of them, so it shows
                // "All" instead of a list.
                if (oWorkflow.OrderTypeDefault)
                {
                    //display that it is for all Order Types
                    sTemp = "All";
                }
                else
                {
                    //display names of Order Types that workflow applies to
                    sTemp = string.Empty;
                    foreach (int ID in oWorkflow.OrderTypes)
                    {
                        // IDs not found in m_alOrderTypes add the "no longer available" text in
                        // place of a name.
                        if (m_alOrderTypes[ID] != null)
                        {
                            sTemp += m_alOrderTypes[ID].DisplayName + ", ";
                        }
                        else
                        {
                            sTemp += WorkflowProjectResource.Strings.OrderTypeNoLongerAvailable;
                        }
                    }
                    // Cuts off the final two characters; for example "Retail, Online, " becomes
                    // "Retail, Online".
                    sTemp = sTemp.Substring(0, sTemp.Length - 2);
                }
                oToolTip.AppendLine(sTemp);
                lvsiTemp = new ListViewItem.ListViewSubItem(lviTemp, sTemp);
                lvsiTemp.Tag = sTemp;
                lviTemp.SubItems.Add(lvsiTemp);
            }

            if (m_oAppObject.AppConfig.WorkflowUseBusinessSegments)
            {
                oToolTip.AppendLine(m_oAppObject.AppConfig.BusinessSegmentText + ":");
                if (oWorkflow.BusinessSegmentDefault)
                {
                    //display that it is for all Business Segments
                    sTemp = WorkflowProjectResource.Strings.All;
                }
                else
                {
                    //display names of Business Segments that workflow applies to
                    sTemp = string.Empty;
                    foreach (int ID in oWorkflow.BusinessSegments)
                    {
                        // Same lookup as for order types, but through the BusinessSegment method
                        // of the list.
                        if (m_alBusinessSegments.BusinessSegment(ID) != null)
                        {
                            sTemp += m_alBusinessSegments.BusinessSegment(ID).Name + ", ";
                        }
                        else
                        {
                            sTemp += WorkflowProjectResource.Strings.BusinessSegmentNoLongerAvailable;
                        }
                    }
                    sTemp = sTemp.Substring(0, sTemp.Length - 2);
                }
                oToolTip.AppendLine(sTemp);
                lvsiTemp = new ListViewItem.ListViewSubItem(lviTemp, sTemp);
                lvsiTemp.Tag = sTemp;
                lviTemp.SubItems.Add(lvsiTemp);
            }

            if (m_oAppObject.AppConfig.WorkflowUseClients)
            {
                oToolTip.AppendLine(m_oAppObject.AppConfig.SystemNameClientSingular + ":");
                if (oWorkflow.ClientDefault)
                {
                    //display that it is for all Clients
                    sTemp = "All";
                }
                else
                {
                    //display names of Clients that workflow applies to
                    sTemp = string.Empty;
                    foreach (Guid ID in oWorkflow.Clients)
                    {
                        // Client IDs missing from m_alClients add nothing to the text.
                        if (m_alClients.ContainsKey(ID))
                        {
                            sTemp += m_alClients[ID] + ", ";
                        }
                    }
                    sTemp = sTemp.Substring(0, sTemp.Length - 2);
                }
                oToolTip.AppendLine(sTemp);
                lvsiTemp = new ListViewItem.ListViewSubItem(lviTemp, sTemp);
                lvsiTemp.Tag = sTemp;
                lviTemp.SubItems.Add(lvsiTemp);
            }

            lviTemp.Tag = oWorkflow;
            // The tooltip repeats each dimension as a label line followed by its value line.
            lviTemp.ToolTipText = oToolTip.ToString();
            lvWorkflows.Items.Add(lviTemp);
        }

        private void DisplayWorkflows()
        {
            // Refresh with no pending check change: passing null with true means only clients
            // already in CheckedItems count.
            DisplayWorkflows(null, true);
        }

        /// <summary>
        /// Rebuilds the list from freshly loaded workflows. specialClient and bAdd describe a
        /// client box that is being toggled. ItemCheck fires before CheckedItems changes, so a name
        /// being checked must still be counted and a name being unchecked must be ignored.
        /// </summary>
        private void DisplayWorkflows(string specialClient, bool bAdd)
        {
            // Clearing the list drops the selection, so Edit and Delete are turned off with it.
            btnEdit.Enabled = false;
            btnDelete.Enabled = false;

            lvWorkflows.Items.Clear();
            lvWorkflows.SuspendLayout();

            OrderType oSelectedOrderType = (OrderType)cmbxOrderType.SelectedItem;
            BusinessSegment oSelectedBusinessSegment = (BusinessSegment)cmbxBusSeg.SelectedItem;
            if (m_bManufacturer)
            {
                m_alWorkflows = m_oAppObject.RemoteDataAccessSQL.GetAllWorkflows(false);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetAllWorkflows(ref m_alWorkflows, false);
            }
            foreach (Workflow oWorkflow in m_alWorkflows)
            {
                bool bAdded = true;
                if (m_bSelectFromList && m_iExceptThisInt > 0)
                {
                    //Don't display the same workflow as the one we are associating to, or potential children.
                    if (oWorkflow.WorkflowID == m_iExceptThisInt || oWorkflow.ParentID == m_iExceptThisInt)
                    {
                        bAdded = false;
                    }
                }
                // An ID of 0 is the "All" entry added by EnableOrderTypes, so it disables this
                // filter. Otherwise a workflow passes if it is default for order types or lists
                // the chosen ID.
                if (m_oAppObject.AppConfig.WorkflowUseOrderTypes &&
                    oSelectedOrderType.ID != 0 &&
                    !oWorkflow.OrderTypeDefault &&
                    !oWorkflow.OrderTypes.Contains(oSelectedOrderType.ID))
                {
                    bAdded = false;
                }
                if (bAdded &&
                    m_oAppObject.AppConfig.WorkflowUseBusinessSegments &&
                    oSelectedBusinessSegment.ID != 0 &&
                    !oWorkflow.BusinessSegmentDefault &&
                    !oWorkflow.BusinessSegments.Contains(oSelectedBusinessSegment.ID))
                {
                    bAdded = false;
                }
                // A workflow passes the client filter if it is default for clients or if any of
                // its clients counts as checked.
                if (bAdded && m_oAppObject.AppConfig.WorkflowUseClients)
                {
                    bool bFound = false;
                    if (oWorkflow.ClientDefault)
                    {
                        bFound = true;
                    }
                    else
                    {
                        foreach (Guid ID in oWorkflow.Clients)
                        {
                            // Example: checking client "B" while only "A" is checked calls this
                            // with ("B", true). A workflow whose only client is B passes here,
                            // even though B is not yet in CheckedItems.
                            if (bAdd && m_alClients.ContainsKey(ID) && (m_alClients[ID] == specialClient))
                            {
                                bFound = true;
                                break;
                            }
                            if (m_alClients.ContainsKey(ID))
                            {
                                string CheckedName = m_alClients[ID];
                                if (chlbxClients.CheckedItems.Contains(CheckedName))
                                {
                                    // Example: unchecking "A" calls this with ("A", false). A
                                    // workflow whose only checked client is A fails, while one
                                    // that also has checked client C still passes on C.
                                    if (bAdd || (m_alClients[ID] != specialClient))
                                    {
                                        bFound = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }
                    if (!bFound) bAdded = false;
                }
                if (bAdded)
                {
                    AddWorkflowToListView(oWorkflow);
                }
            }

            lvWorkflows.ResumeLayout();
            // With the filter side collapsed, New is disabled once any workflow is loaded,
            // counting the unfiltered list, so with no filter dimensions this form creates at most
            // one. Otherwise New follows the configure right.
            if (splitPnlMain.Panel1Collapsed && m_alWorkflows.Count > 0)
            {
                btnNew.Enabled = false;
            }
            else
            {
                btnNew.Enabled = m_bCanConfigureWorkflow;
            }
        }

        /// <summary>
        /// Opens the edit dialog with DoCheckAssociations hooked to its CheckAssociations event
        /// while the dialog is shown, and unhooks it afterwards.
        /// </summary>
        private void DisplayEditWorkflowForm(Workflow oWorkflow)
        {
            FormEditWorkflow form = new FormEditWorkflow(oWorkflow, m_alClients, m_alBusinessSegments, m_alOrderTypes, m_bManufacturer, m_bCanConfigureWorkflow, m_oAppObject);
            form.Icon = this.Icon;
            form.CheckAssociations += new CheckAssociationsHandler(DoCheckAssociations);
            DialogResult result = form.ShowDialog();
            form.CheckAssociations -= new CheckAssociationsHandler(DoCheckAssociations);
            //update the data if a connection was made
            if (result == DialogResult.Yes)
            {
                if (m_bManufacturer)
                {
                    m_alWorkflows = m_oAppObject.RemoteDataAccessSQL.GetAllWorkflows(false);
                }
                else
                {
                    m_oAppObject.RemoteDataAccess.GetAllWorkflows(ref m_alWorkflows, false);
                }
                CreateCopy(oWorkflow);
            }

            DisplayWorkflows();
        }

        //update the datasource to allow for the workflow to change to a new version
        //rather than changing the original one.
        private void CreateCopy(Workflow oWorkflow)
        {
            // Hands the clone, not oWorkflow, to DisplayEditWorkflowForm, which may call back here
            // again.
            Workflow newWorkflow = oWorkflow.Clone();

            DisplayEditWorkflowForm(newWorkflow);
        }

        #region Filter Setups
        /// <summary>
        /// Puts an "All" entry with ID 0 first, so index 0 always means no filter, followed by the
        /// loaded order types. When the dimension is off, the combo keeps only that entry, its
        /// panel stays hidden, and its height is taken off both the splitter and the form.
        /// </summary>
        private void EnableOrderTypes()
        {
            //If we don't want to display the Order Type,
            //show the panel as closed
            pnlOrderType.Visible = false;

            //clear out any old orderTypes
            cmbxOrderType.Items.Clear();

            //Add a default 'All' item
            OrderType oOrderType = new OrderType();
            oOrderType.ID = 0;
            oOrderType.DisplayName = "All";
            cmbxOrderType.Items.Add(oOrderType);
            cmbxOrderType.ValueMember = "ID";
            cmbxOrderType.DisplayMember = "DisplayName";
            // Setting the index raises SelectedIndexChanged, which Filters_SelectedIndexChanged
            // ignores while m_bLoading is true.
            cmbxOrderType.SelectedIndex = 0;

            // Stays an empty list when order types are off, so lookups in AddWorkflowToListView
            // still have a list to query.
            m_alOrderTypes = new OrderTypeList();

            if (m_oAppObject.AppConfig.WorkflowUseOrderTypes)
            {
                pnlOrderType.Visible = true;
                lblOrderType.Text = m_oAppObject.AppConfig.OrderTypeText;

                if (m_bManufacturer)
                {
                    // Get all ordertypes
                    m_alOrderTypes = m_oAppObject.RemoteDataAccessSQL.GetOrderTypes();
                }
                else
                {
                    //Get all ordertypes
                    m_oAppObject.RemoteDataAccess.FillOrderTypes(ref m_alOrderTypes);
                }

                foreach (OrderType o in m_alOrderTypes)
                {
                    cmbxOrderType.Items.Add(o);
                }

                // The column is added only for an enabled dimension, which keeps columns aligned
                // with the sub-items of each row.
                ColumnHeader newheader = new ColumnHeader();
                newheader.Text = m_oAppObject.AppConfig.OrderTypeText;
                newheader.Width = 125;
                lvWorkflows.Columns.Add(newheader);
            }
            else
            {
                //There are no order types - cut the workflows list a bit smaller.
                splitPnlMain.SplitterDistance -= pnlOrderType.Height;
                this.Height -= pnlOrderType.Height;
            }
        }

        /// <summary>
        /// Follows the same pattern as EnableOrderTypes for business segments, with an "All" entry
        /// of ID 0 at index 0.
        /// </summary>
        private void EnableBusinessSegments()
        {
            //If we don't want to display the Business Segment,
            //show the panel as closed
            pnlBusSeg.Visible = false;

            //clear out any old Business Segments
            cmbxBusSeg.Items.Clear();

            //Add a default 'All' item
            BusinessSegment oBusSeg = new BusinessSegment();
            oBusSeg.ID = 0;
            oBusSeg.Name = "All";
            cmbxBusSeg.Items.Add(oBusSeg);
            cmbxBusSeg.ValueMember = "ID";
            cmbxBusSeg.DisplayMember = "Name";
            cmbxBusSeg.SelectedIndex = 0;

            m_alBusinessSegments = new BusinessSegmentList();

            if (m_oAppObject.AppConfig.WorkflowUseBusinessSegments)
            {
                pnlBusSeg.Visible = true;
                lblBusinessSegment.Text = m_oAppObject.AppConfig.BusinessSegmentText;

                if (m_bManufacturer)
                {
                    //Get all Business Segments
                    m_alBusinessSegments = m_oAppObject.RemoteDataAccessSQL.GetBusinessSegments("");
                }
                else
                {
                    // The non-manufacturer source fills a separate list using the user's ID and
                    // password, and its items are then copied into m_alBusinessSegments.
                    BusinessSegmentList al = new BusinessSegmentList();
                    //Get all Business Segments
                    m_oAppObject.RemoteDataAccess.FillBusinessSegmentsClass(ref al, m_oAppObject.User.UserID, m_oAppObject.User.Password);
                    foreach (BusinessSegment bs in al)
                    {
                        m_alBusinessSegments.Add(bs);
                    }
                }

                foreach (BusinessSegment oBusinessSegment in m_alBusinessSegments)
                {
                    cmbxBusSeg.Items.Add(oBusinessSegment);
                }
                ColumnHeader newheader = new ColumnHeader();
                newheader.Text = m_oAppObject.AppConfig.BusinessSegmentText;
                newheader.Width = 125;
                lvWorkflows.Columns.Add(newheader);
            }
            else
            {
                //There are no Business Segment types - cut the workflows list a bit smaller.
                splitPnlMain.SplitterDistance -= pnlBusSeg.Height;
                this.Height -= pnlBusSeg.Height;
            }
        }

        /// <summary>
        /// Loads clients into m_alClients and lists each name in chlbxClients as checked, so at
        /// first every client passes the filter.
        /// </summary>
        private void EnableClients()
        {
            //If we don't want to display the Clients,
            //show the panel as closed
            pnlClients.Visible = false;

            //clear out any old Clients
            chlbxClients.Items.Clear();

            m_alClients = new Dictionary<Guid, string>();

            if (m_oAppObject.AppConfig.WorkflowUseClients)
            {
                pnlClients.Visible = true;
                gbxClients.Text = m_oAppObject.AppConfig.SystemNameClientPlural;

                //Get all Clients
                DataSet dsClients = new DataSet();

                if (m_bManufacturer)
                {
                    dsClients = m_oAppObject.RemoteDataAccessSQL.GetAllClients(m_bManufacturer);
                }
                else
                {
                    m_oAppObject.RemoteDataAccess.GetAllClients(out dsClients, ClientFilter.None);
                }
                if (dsClients != null && dsClients.Tables.Count > 0)
                {
                    foreach (DataRow drClient in dsClients.Tables[0].Rows)
                    {
                        string ClientName = "";
                        // A null ClientName is stored as an empty string.
                        if (drClient["ClientName"] != System.DBNull.Value)
                        {
                            ClientName = (string)drClient["ClientName"];
                        }
                        // Dictionary.Add throws if the same ClientID appears twice in the table.
                        m_alClients.Add((Guid)drClient["ClientID"], ClientName);
                    }
                }

                //add the clients to the checboxlist
                foreach (KeyValuePair<Guid, string> kvp in m_alClients)
                {
                    // The list box is sorted, so Add returns the index where the name landed, and
                    // that is the index that must be checked.
                    int added = chlbxClients.Items.Add(kvp.Value);
                    chlbxClients.SetItemChecked(added, true);
                }

                //add it to the 'selected' filters on the workflows listview
                ColumnHeader newheader = new ColumnHeader();
                newheader.Text = m_oAppObject.AppConfig.SystemNameClientPlural;
                newheader.Width = 125;
                lvWorkflows.Columns.Add(newheader);
            }
            else
            {
                //There are no Clients - cut the workflows list a bit smaller.
                splitPnlMain.SplitterDistance -= pnlClients.Height;
                this.Height -= pnlClients.Height;
            }
        }
        #endregion // Filter Setups
        #endregion // Control Management

        #region Helper Methods
        //check to see if a particular workflow currently has connections to another workflow
        private bool DoCheckAssociations(Workflow oWorkflow, ref List<WorkflowAssociation> conflicts)
        {
            conflicts = new List<WorkflowAssociation>();

            List<WorkflowAssociation> currAssoc = oWorkflow.GetAssociations();

            bool flag = false;
            //disallow creation of a workflow that will make a conflict with existing workflows
            foreach (Workflow w in m_alWorkflows)
            {
                // Skips the workflow being checked, so its own associations are not counted
                // against it.
                if (w != oWorkflow)
                {
                    List<WorkflowAssociation> assoc = w.GetAssociations();

                    foreach (WorkflowAssociation wa in assoc)
                    {
                        // Contains relies on WorkflowAssociation's Equals, so what counts as a
                        // match depends on how that type compares.
                        if (currAssoc.Contains(wa))
                        {
                            flag = true;
                            conflicts.Add(wa);
                        }
                    }
                }
            }
            return flag;
        }

        /// <summary>
        /// Gets the selected Workflow for the parent form
        /// </summary>
        public Workflow SelectedWorkflow
        {
            // Holds the most recently selected workflow; it is not reset when the selection
            // becomes empty.
            get { return m_oSelectedWorkflow; }
        }


        #endregion // Helper Methods

        #region Event Handlers
        #region Filter Events
        private void Filters_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Ignores changes made while the form is filling or bulk-checking its filters.
            if (m_bLoading) return;
            DisplayWorkflows();
        }

        private void chlbxClients_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (m_bLoading) return;
            // e.NewValue is the state the item is about to take; DisplayWorkflows counts that
            // pending change itself.
            DisplayWorkflows((string)chlbxClients.Items[e.Index], (e.NewValue == CheckState.Checked));
        }
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            // Suppresses one refresh per item, so a single refresh runs after the loop.
            m_bLoading = true;
            for (int iNum = 0; iNum < chlbxClients.Items.Count; iNum++)
            {
                chlbxClients.SetItemChecked(iNum, true);
            }
            m_bLoading = false;
            DisplayWorkflows();
        }

        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            m_bLoading = true;
            for (int Num = 0; Num < chlbxClients.Items.Count; Num++)
            {
                chlbxClients.SetItemChecked(Num, false);
            }
            m_bLoading = false;
            DisplayWorkflows();
        }
        #endregion // Filter Events

        #region Menu Events
        private void btnNew_Click(object sender, EventArgs e)
        {
            // A new Workflow goes through the same dialog used for editing.
            DisplayEditWorkflowForm(new Workflow());
        }
		
        private void btnEdit_Click(object sender, EventArgs e)
        {
            if (lvWorkflows.SelectedItems.Count > 0)
            {
                // MultiSelect is off, so the first selected item is the only one.
                Workflow owf = (Workflow)lvWorkflows.SelectedItems[0].Tag;
                DisplayEditWorkflowForm(owf);
            }
        }

        private void lvWorkflows_DoubleClick(object sender, EventArgs e)
        {
            // In selection mode a double click acts as Accept.
            if (m_bSelectFromList)
            {
                btnAccept_Click(sender, e);
            }
            else
            {
                btnEdit_Click(sender, e);
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (lvWorkflows.SelectedItems.Count > 0)
            {
                // Deletes only after Yes in the confirmation box, uses the data source that
                // matches the user type, and then reloads the list from it.
                if (ZALDETIABox.Show(WorkflowProjectResource.Strings.AreYouSureYouWantToDeleteThisWorkflow, WorkflowProjectResource.Strings.DeleteWorkflow, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    Workflow oWorkflowRemove = (Workflow)lvWorkflows.SelectedItems[0].Tag;
                    if (m_bManufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.DeleteWorkflow(oWorkflowRemove.WorkflowID);
                    }
                    else
                    {
                        m_oAppObject.RemoteDataAccess.DeleteWorkflow(oWorkflowRemove.WorkflowID);
                    }
                    DisplayWorkflows();
                }
            }
        }

        private void lvWorkflows_SelectedIndexChanged(object sender, EventArgs e)
        {
            btnEdit.Enabled = false;
            btnDelete.Enabled = false;
            btnViewHistory.Enabled = false;
            if (lvWorkflows.SelectedItems.Count > 0)
            {
                // Delete needs the configure right; Edit (or View) and history need only a
                // selection.
                if (m_bCanConfigureWorkflow)
                {
                    btnDelete.Enabled = true;
                }
                btnEdit.Enabled = true;
                btnViewHistory.Enabled = true;
                m_oSelectedWorkflow = (Workflow)lvWorkflows.SelectedItems[0].Tag;
            }
        }

        private void btnViewHistory_Click(object sender, EventArgs e)
        {

        }

        private void btnClose_Click(object sender, System.EventArgs e)
        {
            // btnClose is also the form's CancelButton, so Escape takes this path too.
            Close();
        }
        #endregion // Menu Events

        private void btnAccept_Click(object sender, EventArgs e)
        {
            if (m_oSelectedWorkflow != null)
            {
                // btnAccept carries DialogResult OK from the designer, and the button sets the
                // form's result before this handler runs. Setting None when nothing is selected
                // keeps the form open after the message.
                DialogResult = DialogResult.OK;
            }
            else
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.PleaseSelectAWorkflowOrHitCancel, WorkflowProjectResource.Strings.SelectWorkflow);
                DialogResult = DialogResult.None;
            }
        }
        #endregion //Event Handlers

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container only when called from Dispose rather than from a
            // finalizer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Designer layout: both combos share Filters_SelectedIndexChanged, the checked list box
        /// checks on a single click and keeps its items sorted, and the list view allows one
        /// full-row selection with item tooltips.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormWorkflowManagement));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.gbxFilters = new System.Windows.Forms.GroupBox();
            this.pnlClients = new System.Windows.Forms.Panel();
            this.gbxClients = new System.Windows.Forms.GroupBox();
            this.panel5 = new System.Windows.Forms.Panel();
            this.chlbxClients = new System.Windows.Forms.CheckedListBox();
            this.pnlClientsBtns = new System.Windows.Forms.Panel();
            this.btnSelectNone = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.pnlBusSeg = new System.Windows.Forms.Panel();
            this.cmbxBusSeg = new System.Windows.Forms.ComboBox();
            this.lblBusinessSegment = new System.Windows.Forms.Label();
            this.pnlOrderType = new System.Windows.Forms.Panel();
            this.cmbxOrderType = new System.Windows.Forms.ComboBox();
            this.lblOrderType = new System.Windows.Forms.Label();
            this.gbxWorkflows = new System.Windows.Forms.GroupBox();
            this.pnlWorkflows = new System.Windows.Forms.Panel();
            this.lvWorkflows = new System.Windows.Forms.ListView();
            this.columnName = new System.Windows.Forms.ColumnHeader();
            this.toolStripWorkflows = new System.Windows.Forms.ToolStrip();
            this.btnNew = new System.Windows.Forms.ToolStripButton();
            this.btnEdit = new System.Windows.Forms.ToolStripButton();
            this.btnDelete = new System.Windows.Forms.ToolStripButton();
            this.btnViewHistory = new System.Windows.Forms.ToolStripButton();
            this.pnlButtons.SuspendLayout();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            this.gbxFilters.SuspendLayout();
            this.pnlClients.SuspendLayout();
            this.gbxClients.SuspendLayout();
            this.panel5.SuspendLayout();
            this.pnlClientsBtns.SuspendLayout();
            this.pnlBusSeg.SuspendLayout();
            this.pnlOrderType.SuspendLayout();
            this.gbxWorkflows.SuspendLayout();
            this.pnlWorkflows.SuspendLayout();
            this.toolStripWorkflows.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitPnlMain.Name = "splitPnlMain";
            this.splitPnlMain.Panel1.Controls.Add(this.gbxFilters);
            this.splitPnlMain.Panel2.Controls.Add(this.gbxWorkflows);
            // 
            // gbxFilters
            // 
            this.gbxFilters.Controls.Add(this.pnlClients);
            this.gbxFilters.Controls.Add(this.pnlBusSeg);
            this.gbxFilters.Controls.Add(this.pnlOrderType);
            resources.ApplyResources(this.gbxFilters, "gbxFilters");
            this.gbxFilters.Name = "gbxFilters";
            this.gbxFilters.TabStop = false;
            // 
            // pnlClients
            // 
            this.pnlClients.Controls.Add(this.gbxClients);
            resources.ApplyResources(this.pnlClients, "pnlClients");
            this.pnlClients.Name = "pnlClients";
            // 
            // gbxClients
            // 
            resources.ApplyResources(this.gbxClients, "gbxClients");
            this.gbxClients.Controls.Add(this.panel5);
            this.gbxClients.Controls.Add(this.pnlClientsBtns);
            this.gbxClients.Name = "gbxClients";
            this.gbxClients.TabStop = false;
            // 
            // panel5
            // 
            this.panel5.Controls.Add(this.chlbxClients);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // chlbxClients
            // 
            this.chlbxClients.CheckOnClick = true;
            resources.ApplyResources(this.chlbxClients, "chlbxClients");
            this.chlbxClients.FormattingEnabled = true;
            this.chlbxClients.Name = "chlbxClients";
            this.chlbxClients.Sorted = true;
            this.chlbxClients.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.chlbxClients_ItemCheck);
            // 
            // pnlClientsBtns
            // 
            this.pnlClientsBtns.Controls.Add(this.btnSelectNone);
            this.pnlClientsBtns.Controls.Add(this.btnSelectAll);
            resources.ApplyResources(this.pnlClientsBtns, "pnlClientsBtns");
            this.pnlClientsBtns.Name = "pnlClientsBtns";
            // 
            // btnSelectNone
            // 
            resources.ApplyResources(this.btnSelectNone, "btnSelectNone");
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.UseVisualStyleBackColor = true;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // pnlBusSeg
            // 
            this.pnlBusSeg.Controls.Add(this.cmbxBusSeg);
            this.pnlBusSeg.Controls.Add(this.lblBusinessSegment);
            resources.ApplyResources(this.pnlBusSeg, "pnlBusSeg");
            this.pnlBusSeg.Name = "pnlBusSeg";
            // 
            // cmbxBusSeg
            // 
            resources.ApplyResources(this.cmbxBusSeg, "cmbxBusSeg");
            this.cmbxBusSeg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxBusSeg.FormattingEnabled = true;
            this.cmbxBusSeg.Name = "cmbxBusSeg";
            this.cmbxBusSeg.SelectedIndexChanged += new System.EventHandler(this.Filters_SelectedIndexChanged);
            // 
            // lblBusinessSegment
            // 
            resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
            this.lblBusinessSegment.Name = "lblBusinessSegment";
            // 
            // pnlOrderType
            // 
            this.pnlOrderType.Controls.Add(this.cmbxOrderType);
            this.pnlOrderType.Controls.Add(this.lblOrderType);
            resources.ApplyResources(this.pnlOrderType, "pnlOrderType");
            this.pnlOrderType.Name = "pnlOrderType";
            // 
            // cmbxOrderType
            // 
            resources.ApplyResources(this.cmbxOrderType, "cmbxOrderType");
            this.cmbxOrderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxOrderType.FormattingEnabled = true;
            this.cmbxOrderType.Name = "cmbxOrderType";
            this.cmbxOrderType.SelectedIndexChanged += new System.EventHandler(this.Filters_SelectedIndexChanged);
            // 
            // lblOrderType
            // 
            resources.ApplyResources(this.lblOrderType, "lblOrderType");
            this.lblOrderType.Name = "lblOrderType";
            // 
            // gbxWorkflows
            // 
            this.gbxWorkflows.Controls.Add(this.pnlWorkflows);
            this.gbxWorkflows.Controls.Add(this.toolStripWorkflows);
            resources.ApplyResources(this.gbxWorkflows, "gbxWorkflows");
            this.gbxWorkflows.Name = "gbxWorkflows";
            this.gbxWorkflows.TabStop = false;
            // 
            // pnlWorkflows
            // 
            this.pnlWorkflows.Controls.Add(this.lvWorkflows);
            resources.ApplyResources(this.pnlWorkflows, "pnlWorkflows");
            this.pnlWorkflows.Name = "pnlWorkflows";
            // 
            // lvWorkflows
            // 
            this.lvWorkflows.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnName});
            resources.ApplyResources(this.lvWorkflows, "lvWorkflows");
            this.lvWorkflows.FullRowSelect = true;
            this.lvWorkflows.HideSelection = false;
            this.lvWorkflows.MultiSelect = false;
            this.lvWorkflows.Name = "lvWorkflows";
            this.lvWorkflows.ShowItemToolTips = true;
            this.lvWorkflows.UseCompatibleStateImageBehavior = false;
            this.lvWorkflows.View = System.Windows.Forms.View.Details;
            this.lvWorkflows.SelectedIndexChanged += new System.EventHandler(this.lvWorkflows_SelectedIndexChanged);
            this.lvWorkflows.DoubleClick += new System.EventHandler(this.lvWorkflows_DoubleClick);
            // 
            // columnName
            // 
            resources.ApplyResources(this.columnName, "columnName");
            // 
            // toolStripWorkflows
            // 
            this.toolStripWorkflows.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripWorkflows.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnNew,
            this.btnEdit,
            this.btnDelete,
            this.btnViewHistory});
            resources.ApplyResources(this.toolStripWorkflows, "toolStripWorkflows");
            this.toolStripWorkflows.Name = "toolStripWorkflows";
            // 
            // btnNew
            // 
            resources.ApplyResources(this.btnNew, "btnNew");
            this.btnNew.Name = "btnNew";
            this.btnNew.Click += new System.EventHandler(this.btnNew_Click);
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnDelete
            // 
            resources.ApplyResources(this.btnDelete, "btnDelete");
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnViewHistory
            // 
            resources.ApplyResources(this.btnViewHistory, "btnViewHistory");
            this.btnViewHistory.Name = "btnViewHistory";
            this.btnViewHistory.Click += new System.EventHandler(this.btnViewHistory_Click);
            // 
            // FormWorkflowManagement
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.splitPnlMain);
            this.Controls.Add(this.pnlButtons);
            this.Name = "FormWorkflowManagement";
            this.pnlButtons.ResumeLayout(false);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.gbxFilters.ResumeLayout(false);
            this.pnlClients.ResumeLayout(false);
            this.pnlClients.PerformLayout();
            this.gbxClients.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            this.pnlClientsBtns.ResumeLayout(false);
            this.pnlBusSeg.ResumeLayout(false);
            this.pnlBusSeg.PerformLayout();
            this.pnlOrderType.ResumeLayout(false);
            this.pnlOrderType.PerformLayout();
            this.gbxWorkflows.ResumeLayout(false);
            this.gbxWorkflows.PerformLayout();
            this.pnlWorkflows.ResumeLayout(false);
            this.toolStripWorkflows.ResumeLayout(false);
            this.toolStripWorkflows.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
