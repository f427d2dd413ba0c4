/*
 * Lists the product groups not marked deleted in a details list view and lets the user add, edit
 * and soft-delete them through a modal editor. The constructor stores two connection strings and
 * two SqlConnections, then calls LoadData. LoadData reads clients through the CenterPoint
 * connection into a shared client list, then reads product groups with their client IDs and
 * business segments through the ParadigmPlus connection and adds one row for each group. Each row
 * holds its clsProductGroup in Tag, and m_oLVIHash maps each Tag to its ListViewItem. Delete calls
 * ExecuteNonQuery, and ADO.NET requires an open connection for that.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRiaEditor.ProductGroups;

namespace WeltaRiaEditor.ProductGroups 
{
    public class FormMaintainProductGroups : System.Windows.Forms.Form
    {
        /// <summary>
        /// Used as the caption of every message box shown by this form except the combination-links
        /// error, and as the form title set in InitializeComponent.
        /// </summary>
        private const string MBOX_CAPTION = "Maintain Product Groups";

        /// <summary>
        /// This and the CenterPoint string are only forwarded to FormModifyProductGroup; every
        /// query in this form runs through the SqlConnection fields.
        /// </summary>
        private string m_sParadigmPlusConnectionString = "";
        private string m_sCenterPointConnectionString = "";
        /// <summary>
        /// Plural label passed to the editor; the constructor replaces this default only when it is
        /// given a non-empty override.
        /// </summary>
        private string m_sClientNamePlural = "Clients";
        /// <summary>
        /// Product groups and their link tables are read and written through this connection.
        /// </summary>
        private SqlConnection m_oParadigmPlusSQLConnection;
        /// <summary>
        /// Used here for the Clients query, and passed to the editor and to the global-changes
        /// helper on delete.
        /// </summary>
        private SqlConnection m_oCenterPointSQLConnection;

        /// <summary>
        /// Built once in LoadData in client-name order; each item's text is the client name and its
        /// Tag is the ClientID Guid. The same list instance is handed to every editor dialog.
        /// </summary>
        private System.Collections.Generic.List<ListViewItem> m_oFullClientList;
        /// <summary>
        /// Keys are client Guids or clsProductGroup objects, and values are their ListViewItems.
        /// Hashtable.Add throws on a duplicate key, so a repeated ClientID ends client loading
        /// through the error box in LoadData.
        /// </summary>
        private Hashtable m_oLVIHash;

        /// <summary>
        /// Not used by this form itself; it is only forwarded to FormModifyProductGroup.
        /// </summary>
        private WeltaRia.PKToolsConfig m_oPKConfig;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ListView lvwProductGroups;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colStartQuoteDate;
        private System.Windows.Forms.ColumnHeader colStartOrderDate;
        private System.Windows.Forms.ColumnHeader colStartShipDate;
        private System.Windows.Forms.ColumnHeader colStopQuoteDate;
        private System.Windows.Forms.ColumnHeader colStopOrderDate;
        private System.Windows.Forms.ColumnHeader colStopShipDate;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnEdit;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnCombinationLinks;
        private ColumnHeader colType;

        /// <summary>
        /// ClientOverrideName must not be null because its Length is read. LoadData runs inside the
        /// constructor, so the queries block it. A failing Fill is not caught and propagates to
        /// whoever creates the form.
        /// </summary>
        public FormMaintainProductGroups(string PPlusConnString, string CPConnString, SqlConnection PPlusConnection, SqlConnection CPConnection, string ClientOverrideName, WeltaRia.PKToolsConfig pKToolsConfig)
        {
            InitializeComponent();
            m_oPKConfig = pKToolsConfig;
            m_sParadigmPlusConnectionString = PPlusConnString;
            m_sCenterPointConnectionString = CPConnString;
            m_oParadigmPlusSQLConnection = PPlusConnection;
            m_oCenterPointSQLConnection = CPConnection;

            if (ClientOverrideName.Length > 0)
                m_sClientNamePlural = ClientOverrideName;

            this.LoadData();
        }

        /// <summary>
        /// Rebuilds the client list and the hash, then loads product groups. An error on any row
        /// shows one message box and returns at once, so rows added before it stay and the rest are
        /// skipped. Errors thrown by the Fill calls outside the try blocks are not caught here.
        /// </summary>
        private void LoadData()
        {
            m_oFullClientList = new List<ListViewItem>();
            m_oLVIHash = new Hashtable();

            DataSet oDS;
            string sSQL;
            SqlCommand oCMD;
            SqlDataAdapter oDA;
            // The ORDER BY is what keeps m_oFullClientList sorted by client name.
            sSQL = "select ClientName, ClientID from Clients order by ClientName";
            oCMD = new SqlCommand(sSQL, this.m_oCenterPointSQLConnection);
            oCMD.CommandType = CommandType.Text;
            oDA = new SqlDataAdapter(oCMD);
            oDS = new DataSet();
            oDA.Fill(oDS, "Clients");
            ListViewItem oLVI;
            if (oDS.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow oDR in oDS.Tables[0].Rows)
                {
                    try
                    {
                        // A NULL name or a ClientID that is not a Guid throws here. The return in
                        // the handler then also skips all product group loading.
                        oLVI = new ListViewItem((string)oDR["ClientName"]);
                        oLVI.Tag = (Guid)oDR["ClientID"];
                        m_oFullClientList.Add(oLVI);
                        m_oLVIHash.Add(oLVI.Tag, oLVI);
                    }
                    catch (Exception expt)
                    {
                        MessageBox.Show("There was an error loading clients:\n" + expt.Message + "\n\nIf the problem persists please contact your system administrator.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                }
            }
            oDS = null;

            // A NULL deleted flag counts as live, and btnDelete_Click marks rows by setting
            // deleted = 1.
            sSQL = "select * from ProductGroups where (deleted = 0 or deleted is null)";
            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
            oCMD.CommandType = CommandType.Text;
            oDA = new SqlDataAdapter(oCMD);
            oDS = new DataSet();
            oDA.Fill(oDS, "ProductGroups");

            if (oDS.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow oDR in oDS.Tables[0].Rows)
                {
                    try
                    {
                        // Stays -1 when ID is NULL or not an int, because the cast throws and the
                        // exception is swallowed. Such a group gets no client or segment lookups
                        // because of the iID > 0 check below.
                        int iID = -1;
                        try
                        {
                            iID = (int)oDR["ID"];
                        }
                        catch
                        { }
                        string sName = oDR["Name"].ToString();
                        // DateTime.MinValue marks a missing date, and AddProductGroupToTree shows
                        // an empty cell for it.
                        DateTime dStartQuote = DateTime.MinValue;
                        DateTime dStartOrder = DateTime.MinValue;
                        DateTime dStartShip = DateTime.MinValue;
                        DateTime dStopQuote = DateTime.MinValue;
                        DateTime dStopOrder = DateTime.MinValue;
                        DateTime dStopShip = DateTime.MinValue;

                        if (oDR["StartQuoteDate"] != DBNull.Value)
                            dStartQuote = (DateTime)oDR["StartQuoteDate"];
                        else
                            dStartQuote = DateTime.MinValue;
                        if (oDR["StartOrderDate"] != DBNull.Value)
                            dStartOrder = (DateTime)oDR["StartOrderDate"];
                        else
                            dStartOrder = DateTime.MinValue;
                        if (oDR["StartShipDate"] != DBNull.Value)
                            dStartShip = (DateTime)oDR["StartShipDate"];
                        else
                            dStartShip = DateTime.MinValue;
                        if (oDR["StopQuoteDate"] != DBNull.Value)
                            dStopQuote = (DateTime)oDR["StopQuoteDate"];
                        else
                            dStopQuote = DateTime.MinValue;
                        if (oDR["StopOrderDate"] != DBNull.Value)
                            dStopOrder = (DateTime)oDR["StopOrderDate"];
                        else
                            dStopOrder = DateTime.MinValue;
                        if (oDR["StopShipDate"] != DBNull.Value)
                            dStopShip = (DateTime)oDR["StopShipDate"];
                        else
                            dStopShip = DateTime.MinValue;

                        // A bit column's ToString gives "True" or "False", which bool.Parse
                        // accepts. A NULL gives an empty string, so Parse throws and the flag
                        // stays false.
                        bool bInclude = false;
                        try
                        {
                            bInclude = bool.Parse(oDR["IsInclude"].ToString());
                        }
                        catch
                        { }

                        ProductGroupTypes eType = ProductGroupTypes.Normal;
                        try
                        {
                            // NULL makes the conversion throw, which leaves Normal. An integer
                            // that matches no enum member is kept as is, and its ToString shows
                            // the number.
                            eType = (ProductGroupTypes)(Convert.ToInt32(oDR["Type"]));
                        }
                        catch
                        { }

                        List<Guid> oClientIDs = new List<Guid>();
                        List<string> oBusinessSegments = new List<string>();

                        // The ID is appended to the SQL as integer text, and only links not marked
                        // deleted are read.
                        if (iID > 0)
                        {
                            // Get Client IDs
                            DataSet oClientDS = null;
                            sSQL = "select ClientID from ProductGroupsToClients Where ProductGroupID = " + iID.ToString() + " and (deleted = 0 or deleted is null)";
                            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
                            oCMD.CommandType = CommandType.Text;
                            oDA = new SqlDataAdapter(oCMD);
                            oClientDS = new DataSet();
                            oDA.Fill(oClientDS, "ProductGroupsToClients");
                            if (oClientDS.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow oCDR in oClientDS.Tables[0].Rows)
                                {
                                    // A NULL ClientID makes this cast throw, and the outer handler
                                    // then stops the whole load.
                                    oClientIDs.Add((Guid)oCDR["ClientID"]);
                                }
                            }

                            // Get Business Segments
                            DataSet oBSDS = null;
                            sSQL = "select BusinessSegment from ProductGroupsToBusinessSegments Where ProductGroupID = " + iID.ToString() + " and (deleted = 0 or deleted is null)";
                            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
                            oCMD.CommandType = CommandType.Text;
                            oDA = new SqlDataAdapter(oCMD);
                            oBSDS = new DataSet();
                            oDA.Fill(oBSDS, "ProductGroupsToBusinessSegments");
                            if (oBSDS.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow oBSDR in oBSDS.Tables[0].Rows)
                                {
                                    oBusinessSegments.Add(oBSDR["BusinessSegment"].ToString());
                                }
                            }
                        }

                        clsProductGroup oPG = new clsProductGroup(iID, sName, dStartQuote, dStartOrder, dStartShip, dStopQuote, dStopOrder, dStopShip, bInclude, eType, oClientIDs, oBusinessSegments);
                        if (oPG != null)
                        {
                            // Adds both the visible row and its hash entry.
                            AddProductGroupToTree(oPG);
                        }
                    }
                    catch (Exception expt)
                    {
                        MessageBox.Show("There was an error loading product groups:\n" + expt.Message + "\n\nIf the problem persists please contact your system administrator.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Builds one row: the name, the six dates in the order the columns are defined in
        /// InitializeComponent, and then the type. A date equal to MinValue gives an empty cell;
        /// any other date uses the current culture's short format. Because the list view sorts
        /// ascending, the row lands by name and not at the end. Adding a group object that is
        /// already a hash key throws.
        /// </summary>
        private void AddProductGroupToTree(clsProductGroup oPG)
        {
            ListViewItem oLVI = new ListViewItem(oPG.Name);	//Text for the node
            if (oPG.StartQuoteDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StartQuoteDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            if (oPG.StartOrderDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StartOrderDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            if (oPG.StartShipDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StartShipDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            if (oPG.StopQuoteDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StopQuoteDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            if (oPG.StopOrderDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StopOrderDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            if (oPG.StopShipDate > DateTime.MinValue)
            {
                oLVI.SubItems.Add(oPG.StopShipDate.ToShortDateString());
            }
            else
            {
                oLVI.SubItems.Add("");
            }
            oLVI.SubItems.Add(oPG.ProductGroupType.ToString());

            oLVI.Tag = oPG;
            this.lvwProductGroups.Items.Add(oLVI);

            m_oLVIHash.Add(oLVI.Tag, oLVI);
        }

        /// <summary>
        /// Removes the old row and its hash entry before rebuilding. EditItem passes the same Tag
        /// object back, so Hashtable.Add would throw on the duplicate key if the entry were not
        /// removed first. Re-adding the row also lets the sorted list reposition a renamed group.
        /// The layout matches AddProductGroupToTree.
        /// </summary>
        private void UpdateProductGroupTreeItem(ListViewItem oLVI, clsProductGroup oPG)
        {
            this.m_oLVIHash.Remove(oLVI.Tag);
            this.lvwProductGroups.Items.Remove(oLVI);

            ListViewItem oNewLVI = new ListViewItem(oPG.Name);	//Text for the node
            if (oPG.StartQuoteDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StartQuoteDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            if (oPG.StartOrderDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StartOrderDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            if (oPG.StartShipDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StartShipDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            if (oPG.StopQuoteDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StopQuoteDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            if (oPG.StopOrderDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StopOrderDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            if (oPG.StopShipDate > DateTime.MinValue)
            {
                oNewLVI.SubItems.Add(oPG.StopShipDate.ToShortDateString());
            }
            else
            {
                oNewLVI.SubItems.Add("");
            }
            oNewLVI.SubItems.Add(oPG.ProductGroupType.ToString());

            oNewLVI.Tag = oPG;
            m_oLVIHash.Add(oNewLVI.Tag, oNewLVI);
            this.lvwProductGroups.Items.Add(oNewLVI);
        }

        /// <summary>
        /// Needs exactly one selected row. The editor receives that row's clsProductGroup itself,
        /// and on OK the row is rebuilt from that same Tag object. The row therefore shows only the
        /// changes the editor made to that object.
        /// </summary>
        private void EditItem()
        {
            if (this.lvwProductGroups.SelectedItems.Count == 1)
            {
                FormModifyProductGroup oFMPG = new FormModifyProductGroup((clsProductGroup)this.lvwProductGroups.SelectedItems[0].Tag, this.m_oFullClientList, this.m_sParadigmPlusConnectionString, this.m_sCenterPointConnectionString, this.m_sClientNamePlural, m_oParadigmPlusSQLConnection, m_oCenterPointSQLConnection, m_oPKConfig);
                if (oFMPG != null)
                {
                    if (oFMPG.ShowDialog() == DialogResult.OK)
                    {
                        this.UpdateProductGroupTreeItem(this.lvwProductGroups.SelectedItems[0], (clsProductGroup)this.lvwProductGroups.SelectedItems[0].Tag);
                    }
                }
                oFMPG = null;
            }
            else if (this.lvwProductGroups.SelectedItems.Count < 1)
            {
                MessageBox.Show("You must select an item before you can edit one", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            else
            {
                MessageBox.Show("You can only edit one product group at a time, please choose one product group and try again.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Starts a new group with all six dates set to today. On OK the group object is added to
        /// the list; on cancel the list is left unchanged.
        /// </summary>
        private void btnAdd_Click(object sender, EventArgs e)
        {
            clsProductGroup oPG = new clsProductGroup();
            oPG.StartQuoteDate = DateTime.Today;
            oPG.StopQuoteDate = DateTime.Today;
            oPG.StartOrderDate = DateTime.Today;
            oPG.StopOrderDate = DateTime.Today;
            oPG.StartShipDate = DateTime.Today;
            oPG.StopShipDate = DateTime.Today;

            FormModifyProductGroup oFPMG = new FormModifyProductGroup(oPG, this.m_oFullClientList, this.m_sParadigmPlusConnectionString, this.m_sCenterPointConnectionString, this.m_sClientNamePlural, m_oParadigmPlusSQLConnection, m_oCenterPointSQLConnection, m_oPKConfig);
            if (oFPMG != null)
            {
                if (oFPMG.ShowDialog() == DialogResult.OK)
                {
                    this.AddProductGroupToTree(oPG);
                }
            }
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            EditItem();
        }

        /// <summary>
        /// For each selected group this sets deleted = 1 on the group and its client links, deletes
        /// its ProductGroupLinks rows, calls the global-changes helper, and then removes the row.
        /// The statements are not in a transaction. If one throws, earlier statements for that
        /// group stay applied, its row stays in the list, and the remaining selected groups are not
        /// processed.
        /// </summary>
        private void btnDelete_Click(object sender, EventArgs e)
        {
            if (this.lvwProductGroups.SelectedItems.Count > 0)
            {
                if (MessageBox.Show("Are you sure you would like to delete the selected product groups?", MBOX_CAPTION, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                {
                    // MultiSelect is false in InitializeComponent, so through the UI there is at
                    // most one selected row here.
                    foreach (ListViewItem oLVI in this.lvwProductGroups.SelectedItems)
                    {
                        try
                        {
                            string sSQL;
                            SqlCommand oCMD;
                            // The group ID is embedded as integer text. A new group that was never
                            // saved would still carry whatever ID its constructor set.
                            sSQL = "update productgroups set deleted = 1 where ID = " + ((clsProductGroup)oLVI.Tag).ID.ToString();
                            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
                            oCMD.CommandType = CommandType.Text;
                            oCMD.ExecuteNonQuery();
                            oCMD = null;
                            sSQL = "update ProductGroupsToClients set deleted = 1 where ProductGroupID = " + ((clsProductGroup)oLVI.Tag).ID.ToString();
                            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
                            oCMD.CommandType = CommandType.Text;
                            oCMD.ExecuteNonQuery();
                            sSQL = "delete from ProductGroupLinks where ProductGroupID = " + ((clsProductGroup)oLVI.Tag).ID.ToString();
                            oCMD = new SqlCommand(sSQL, this.m_oParadigmPlusSQLConnection);
                            oCMD.CommandType = CommandType.Text;
                            oCMD.ExecuteNonQuery();
                            clsProductGroupsHelper oHelper = new clsProductGroupsHelper(DateTime.Today);
                            oHelper.UpdatePrefGlobalChangesXML((clsProductGroup)oLVI.Tag, m_oCenterPointSQLConnection, m_oParadigmPlusSQLConnection, oHelper.SerializeProductGroup((clsProductGroup)oLVI.Tag), "", true);
                            this.lvwProductGroups.Items.Remove(oLVI);
                        }
                        catch (Exception expt)
                        {
                            MessageBox.Show("There was an error deleting product groups:\n" + expt.Message + "\n\nPlease contact your system administrator if the problem persists.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return;
                        }
                    }
                }
            }
        }

        private void lvwProductGroups_DoubleClick(object sender, EventArgs e)
        {
            EditItem();
        }

        /// <summary>
        /// The child form receives only the ParadigmPlus connection. If Initialize throws, the
        /// error is shown and the form is never displayed.
        /// </summary>
        private void btnCombinationLinks_Click(object sender, EventArgs e)
        {
            frmCombinationProductGroupLinks oForm = new frmCombinationProductGroupLinks();
            if (oForm != null)
            {
                try
                {
                    oForm.Initialize(m_oParadigmPlusSQLConnection);
                }
                catch (Exception expt)
                {
                    MessageBox.Show("Error loading form:\n\n" + expt.Message + "\n\nIf the problem persists, please contact your system administrator.", "Combinations Form", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                oForm.ShowDialog();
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
        /// The order of the columns here sets the subitem order that AddProductGroupToTree and
        /// UpdateProductGroupTreeItem must follow. The list view is single-select, shows details,
        /// sorts ascending by name, and opens the editor on double-click.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMaintainProductGroups));
            this.lvwProductGroups = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colStartQuoteDate = new System.Windows.Forms.ColumnHeader();
            this.colStartOrderDate = new System.Windows.Forms.ColumnHeader();
            this.colStartShipDate = new System.Windows.Forms.ColumnHeader();
            this.colStopQuoteDate = new System.Windows.Forms.ColumnHeader();
            this.colStopOrderDate = new System.Windows.Forms.ColumnHeader();
            this.colStopShipDate = new System.Windows.Forms.ColumnHeader();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnEdit = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnCombinationLinks = new System.Windows.Forms.Button();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // lvwProductGroups
            // 
            this.lvwProductGroups.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colStartQuoteDate,
            this.colStartOrderDate,
            this.colStartShipDate,
            this.colStopQuoteDate,
            this.colStopOrderDate,
            this.colStopShipDate,
            this.colType});
            this.lvwProductGroups.Location = new System.Drawing.Point(1, 1);
            this.lvwProductGroups.MultiSelect = false;
            this.lvwProductGroups.Name = "lvwProductGroups";
            this.lvwProductGroups.Size = new System.Drawing.Size(881, 232);
            this.lvwProductGroups.Sorting = System.Windows.Forms.SortOrder.Ascending;
            this.lvwProductGroups.TabIndex = 0;
            this.lvwProductGroups.UseCompatibleStateImageBehavior = false;
            this.lvwProductGroups.View = System.Windows.Forms.View.Details;
            this.lvwProductGroups.DoubleClick += new System.EventHandler(this.lvwProductGroups_DoubleClick);
            // 
            // colName
            // 
            this.colName.Text = "Name";
            this.colName.Width = 200;
            // 
            // colStartQuoteDate
            // 
            this.colStartQuoteDate.Text = "Start Quote Date";
            this.colStartQuoteDate.Width = 103;
            // 
            // colStartOrderDate
            // 
            this.colStartOrderDate.Text = "Start Order Date";
            this.colStartOrderDate.Width = 100;
            // 
            // colStartShipDate
            // 
            this.colStartShipDate.Text = "Start Ship Date";
            this.colStartShipDate.Width = 91;
            // 
            // colStopQuoteDate
            // 
            this.colStopQuoteDate.Text = "Stop Quote Date";
            this.colStopQuoteDate.Width = 104;
            // 
            // colStopOrderDate
            // 
            this.colStopOrderDate.Text = "Stop Order Date";
            this.colStopOrderDate.Width = 100;
            // 
            // colStopShipDate
            // 
            this.colStopShipDate.Text = "Stop Ship Date";
            this.colStopShipDate.Width = 90;
            // 
            // btnAdd
            // 
            this.btnAdd.Location = new System.Drawing.Point(1, 239);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(75, 23);
            this.btnAdd.TabIndex = 1;
            this.btnAdd.Text = "&Add";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // btnEdit
            // 
            this.btnEdit.Location = new System.Drawing.Point(82, 239);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(75, 23);
            this.btnEdit.TabIndex = 2;
            this.btnEdit.Text = "&Edit";
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // btnDelete
            // 
            this.btnDelete.Location = new System.Drawing.Point(163, 239);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new System.Drawing.Size(75, 23);
            this.btnDelete.TabIndex = 3;
            this.btnDelete.Text = "&Delete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(807, 239);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 4;
            this.btnClose.Text = "&Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // btnCombinationLinks
            // 
            this.btnCombinationLinks.Location = new System.Drawing.Point(311, 239);
            this.btnCombinationLinks.Name = "btnCombinationLinks";
            this.btnCombinationLinks.Size = new System.Drawing.Size(220, 23);
            this.btnCombinationLinks.TabIndex = 5;
            this.btnCombinationLinks.Text = "&Maintain combination product group links";
            this.btnCombinationLinks.UseVisualStyleBackColor = true;
            this.btnCombinationLinks.Click += new System.EventHandler(this.btnCombinationLinks_Click);
            // 
            // colType
            // 
            this.colType.Text = "Type";
            this.colType.Width = 86;
            // 
            // FormMaintainProductGroups
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(884, 265);
            this.Controls.Add(this.btnCombinationLinks);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.lvwProductGroups);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormMaintainProductGroups";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = MBOX_CAPTION;
            this.ResumeLayout(false);
        }
    }
}
