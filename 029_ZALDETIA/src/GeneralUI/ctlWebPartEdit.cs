/*
 * Edits the DashboardParts table and the DashboardPartsToUsers links that say which users each
 * part is given to. Initialize must run first because it creates the retry helper that LoadData
 * and SaveData use. LoadData copies parts, links and users into local DataTables and binds two
 * grids; choosing a part sets m_sCurrentWebPartID and SelectedWebPartChanged filters the user list
 * and ticks the linked users. Ticking or clearing a user adds or deletes link rows in memory only,
 * and SaveData writes both tables inside one transaction. m_IsLoading keeps the grid handlers idle
 * while the tables are being rebuilt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Errorhandler;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.GeneralUI
{
    public partial class ctlWebPartEdit : UserControl
    {
        private string m_sCenterPointConnectionString;
        /// <summary>
        /// Bound to dgvMain; edits in the grid change rows of this table directly, and SaveData
        /// sends them to DashboardParts.
        /// </summary>
        private DataTable m_dtWebParts;
        /// <summary>
        /// Never bound to a grid; it is edited only by dgvUsers_CellValueChanged and read through
        /// Select filters on DashboardPartID and UserID.
        /// </summary>
        private DataTable m_dtWebPartsToUsers;
        private DataTable m_dtUsers;
        private DataTable m_dtTypes;
        private bool m_IsLoading;
        /// <summary>
        /// Kept as a string because it is pasted into DataTable.Select filter text; a part row
        /// without an ID gives the all-zero GUID string.
        /// </summary>
        private string m_sCurrentWebPartID;
        private Color m_oAltRowColor;
        /// <summary>
        /// Raised while dgvMain_CellValueChanged writes a generated ID, since that write raises
        /// CellValueChanged again.
        /// </summary>
        private bool m_CellValueChanging;
        /// <summary>
        /// Set only at the end of the first successful load, so the column layout and the two added
        /// columns are created once, not on every reload.
        /// </summary>
        private bool m_LoadedOnce;
        private SqlServerRetry m_Retry;

        private const string WEBPART_FIELDS = "ID, Name, Path, AllowDealer, AllowAllUsers, Type";

        public ctlWebPartEdit()
        {
            InitializeComponent();
        }

        public Color AlternateRowColor
        {
            get { return m_oAltRowColor; }
            // Applies the same colour to both grids.
            set {
                m_oAltRowColor = value;
                dgvMain.AlternatingRowsDefaultCellStyle.BackColor = m_oAltRowColor;
            dgvUsers.AlternatingRowsDefaultCellStyle.BackColor = m_oAltRowColor;
            }
        }

        public void Initialize(string CenterPointConnectionString)
        {

            m_sCenterPointConnectionString = CenterPointConnectionString;
            // LoadData and SaveData call m_Retry without a null check, so this must come before
            // them.
            m_Retry = new SqlServerRetry(CenterPointConnectionString);
        }

        public void LoadData()
        {
            // Reset in the finally block, so a failed load does not leave the handlers disabled.
            m_IsLoading = true;
            try
            {
                m_Retry.ExecuteWithRetry((conn) =>
                {
                    //First load up the local datatable of types.
                    m_dtTypes = new DataTable("Types");
                    m_dtTypes.Columns.Add("TypeID", typeof(int));
                    m_dtTypes.Columns.Add("TypeName", typeof(string));
                    // Builds four rows, TypeID 0 to 3, each named by casting the number to
                    // WebPartTypes; the Type combo shows these names.
                    for (int iType = 0; iType < 4; iType++)
                    {
                        m_dtTypes.Rows.Add(new object[] { iType, ((WebPartTypes)iType).ToString() });
                    }

                    //We'll load up all this data locally rather than holding a collection of
                    // the DB connections open for the whole process.
                    SqlCommand oCmd = new SqlCommand("SELECT " + WEBPART_FIELDS + " FROM DashboardParts ORDER BY Name", conn);
                    SqlDataAdapter adapWebParts = new SqlDataAdapter(oCmd);
                    m_dtWebParts = new DataTable();
                    adapWebParts.Fill(m_dtWebParts);
                    // Binding happens while m_IsLoading is true, so the cell events it raises do
                    // no work.
                    dgvMain.DataSource = m_dtWebParts;
                    
                    oCmd = new SqlCommand("SELECT WP2U.DashboardPartID, WP2U.UserID FROM DashboardPartsToUsers WP2U ", conn);
                    SqlDataAdapter adapWebPartsToUsers = new SqlDataAdapter(oCmd);
                    m_dtWebPartsToUsers = new DataTable();
                    adapWebPartsToUsers.Fill(m_dtWebPartsToUsers);

                    oCmd = new SqlCommand("SELECT U.UserID, U.UserName, U.Manufacturer, G.GroupName FROM Users U LEFT OUTER JOIN Groups G on G.GroupID = U.GroupID ORDER BY UserName ", conn);
                    SqlDataAdapter adapUsers = new SqlDataAdapter(oCmd);
                    m_dtUsers = new DataTable();
                    adapUsers.Fill(m_dtUsers);
                    // The grid binds to the table's DefaultView, so the RowFilter set in
                    // SelectedWebPartChanged decides which users appear.
                    dgvUsers.DataSource = m_dtUsers;
                });

                //Now do the post processing on the grids :

                if (!m_LoadedOnce)
                {
                    //dgvMain
                    for (int i = 0; i < dgvMain.Columns.Count; i++)
                    {
                        // Columns are found by name because they come from the SELECT lists above.
                        switch (dgvMain.Columns[i].Name)
                        {
                            case "ID":
                                dgvMain.Columns[i].Visible = false;
                                break;
                            case "Name":
                                dgvMain.Columns[i].Width = 150;
                                break;
                            case "Path":
                                dgvMain.Columns[i].Width = 250;
                                break;
                            case "AllowDealer":
                                dgvMain.Columns[i].Width = 50;
                                dgvMain.Columns[i].HeaderText = "Dealers Allowed";
                                dgvMain.Columns[i].SortMode = DataGridViewColumnSortMode.Automatic;
                                break;
                            case "AllowAllUsers":
                                dgvMain.Columns[i].Width = 70;
                                dgvMain.Columns[i].HeaderText = "All Users";
                                dgvMain.Columns[i].SortMode = DataGridViewColumnSortMode.Automatic;
                                break;
                            // The stored int stays in the table; the TypeCombo column added below
                            // shows and edits it.
                            case "Type":
                                //We'll want a combobox column here, so the raw type column is hidden.
                                dgvMain.Columns[i].Visible = false;
                                break;
                        }
                    }
                    DataGridViewComboBoxColumn oCombo = new DataGridViewComboBoxColumn();
                    oCombo.Name = "TypeCombo";
                    oCombo.HeaderText = "Type";
                    dgvMain.Columns.Add(oCombo);
                    oCombo.DataSource = m_dtTypes;
                    oCombo.ValueMember = "TypeID";
                    oCombo.DisplayMember = "TypeName";
                    // Binds the combo to the hidden Type column, so a stored 2 shows the TypeName
                    // of the m_dtTypes row with TypeID 2, and choosing a name writes its TypeID
                    // back.
                    oCombo.DataPropertyName = "Type";
                    oCombo.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    oCombo.FlatStyle = FlatStyle.Flat;
                    
                    //dgvUsers
                    for (int i = 0; i < dgvUsers.Columns.Count; i++)
                    {
                        switch (dgvUsers.Columns[i].Name)
                        {
                            case "UserID":
                                dgvUsers.Columns[i].Visible = false;
                                break;
                            case "UserName":
                                dgvUsers.Columns[i].ReadOnly = true;
                                break;
                            case "Manufacturer":
                                dgvUsers.Columns[i].ReadOnly = true;
                                break;
                            case "GroupName":
                                dgvUsers.Columns[i].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                                dgvUsers.Columns[i].ReadOnly = true;
                                dgvUsers.Columns[i].HeaderText = "Group";
                                break;
                        }
                    }

                    //Now add a checkbox column where the user will check the users allowed.
                    DataGridViewCheckBoxColumn oCheck = new DataGridViewCheckBoxColumn();
                    oCheck.Name = "dgvcUserChecked";
                    oCheck.HeaderText = "";
                    dgvUsers.Columns.Add(oCheck);
                    // Shown first although it is the last column in the Columns collection.
                    oCheck.DisplayIndex = 0;
                    oCheck.SortMode = DataGridViewColumnSortMode.Automatic;
                    oCheck.Width = 30;
                    m_LoadedOnce = true;
                }
            }
            catch (Exception oExc)
            {
                // Load errors are shown in a dialog and not rethrown, so the caller gets no sign
                // that the tables may be missing.
                ErrorHandler oEH = new ErrorHandler(oExc);
                oEH.ShowDialog();
                oEH.Dispose();
            }
            finally
            {
                m_IsLoading = false;
            }
        }

        public void SaveData()
        {
            try
            {
                // Both updates share one connection and transaction, so parts and links are
                // written together or not at all.
                m_Retry.ExecuteWithRetry((conn, trans) =>
                {
                    SqlDataAdapter oSQLDA;
                    SqlCommandBuilder oSQLCB;

                    //Save the parts table.
                    oSQLDA = new SqlDataAdapter(new SqlCommand("SELECT " + WEBPART_FIELDS + " FROM DashboardParts WHERE 1=0", conn, trans));
                    oSQLCB = new SqlCommandBuilder(oSQLDA);
                    // Rows keep their Added, Modified or Deleted state during the update, so if
                    // the delegate throws they are still pending and can be sent again.
                    oSQLDA.AcceptChangesDuringUpdate = false;
                    oSQLDA.Update(m_dtWebParts);

                    //Save the WebPartsToUsers table.
                    oSQLDA = new SqlDataAdapter(new SqlCommand("SELECT DashboardPartID, UserID FROM DashboardPartsToUsers WHERE 1=0", conn, trans));
                    oSQLCB = new SqlCommandBuilder(oSQLDA);
                    oSQLDA.AcceptChangesDuringUpdate = false;
                    oSQLDA.Update(m_dtWebPartsToUsers);
                });
                // Marks rows unchanged only after ExecuteWithRetry returns, which also makes
                // DataHasBeenModified report false.
                m_dtWebParts.AcceptChanges();
                m_dtWebPartsToUsers.AcceptChanges();
            }
            catch (Exception oExc)
            {
                ErrorHandler oEH = new ErrorHandler(oExc);
                oEH.ShowDialog();
                oEH.Dispose();
            }
        }

        private void dgvUsers_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                // Reacts only to the checkbox column, to real rows and outside loading.
                if (e.ColumnIndex >= 0 && dgvUsers.Columns[e.ColumnIndex].Name == "dgvcUserChecked")
                {
                    if (e.RowIndex >= 0)
                    {
                        if (!m_IsLoading)
                        {
                            if (dgvUsers.Rows[e.RowIndex].Cells["dgvcUserChecked"].Value != DBNull.Value)
                            {
                                if (dgvUsers.Rows[e.RowIndex].Cells["dgvcUserChecked"].Value != null)
                                {
                                    bool bIsChecked = false;
                                    // The cell value is read as text, so only "True" or "False"
                                    // parse; anything else is ignored.
                                    if (bool.TryParse(dgvUsers.Rows[e.RowIndex].Cells["dgvcUserChecked"].Value.ToString(), out bIsChecked))
                                    {
                                        string sUserID = dgvUsers.Rows[e.RowIndex].Cells["UserID"].Value.ToString();
                                        string sFilter = string.Format("DashboardPartID = '{0}' AND UserID = '{1}'", m_sCurrentWebPartID, sUserID);
                                        // Select skips rows already deleted, so a link cleared and
                                        // then ticked again is added as a new row.
                                        DataRow[] drUserGroups = m_dtWebPartsToUsers.Select(sFilter);
                                        if (bIsChecked)
                                        {
                                            // Prevents duplicate links; this also makes the ticks
                                            // set by SelectedWebPartChanged add nothing, since
                                            // those users are already linked.
                                            if (drUserGroups.Length == 0)
                                            {
                                                m_dtWebPartsToUsers.Rows.Add(new object[] { m_sCurrentWebPartID, sUserID });
                                            }
                                        }
                                        else
                                        {
                                            for (int i = 0; i < drUserGroups.Length; i++)
                                            {
                                                // Delete removes a row added since the last save and
                                                // marks a stored row for deletion on SaveData.
                                                drUserGroups[i].Delete();
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception oExc)
            {
                ErrorHandler oEH = new ErrorHandler(oExc);
                oEH.ShowDialog();
                oEH.Dispose();
            }
        }

        private void dgvMain_RowEnter(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex >= 0)
            {
                // A new row has no ID yet, so the current part becomes the all-zero GUID string
                // and the user list shows no ticks until dgvMain_CellValueChanged assigns an ID.
                if (dgvMain.Rows[e.RowIndex].Cells["ID"].Value != DBNull.Value && dgvMain.Rows[e.RowIndex].Cells["ID"].Value != null)
                {
                    string sID = dgvMain.Rows[e.RowIndex].Cells["ID"].Value.ToString();
                    m_sCurrentWebPartID = sID;
                }
                else
                {
                    m_sCurrentWebPartID = Guid.Empty.ToString();
                }
                this.SelectedWebPartChanged();
            }
        }

        /// <summary>
        /// Does nothing while loading or before the link table exists.
        /// </summary>
        private void SelectedWebPartChanged()
        {
            try
            {
                if (!m_IsLoading)
                {
                    List<string> oWebPartSavedUsers = new List<string>();
                    if (m_dtWebPartsToUsers != null)
                    {
                        bool bAllowDealer = false;
                        // AllowDealer counts as false when there is no selection or the cell is
                        // null or DBNull.
                        if (dgvMain.SelectedRows.Count > 0)
                            if (dgvMain.SelectedRows[0].Cells["AllowDealer"].Value != DBNull.Value)
                                if (dgvMain.SelectedRows[0].Cells["AllowDealer"].Value != null)
                                    bAllowDealer = Convert.ToBoolean(dgvMain.SelectedRows[0].Cells["AllowDealer"].Value);
                        foreach (DataRow row in m_dtWebPartsToUsers.Select("DashboardPartID = '" + m_sCurrentWebPartID + "'"))
                        {
                            oWebPartSavedUsers.Add(row["UserID"].ToString());
                        }

                        // With dealers not allowed only Manufacturer users stay visible; otherwise
                        // the filter is cleared and every user shows.
                        if (!bAllowDealer)
                        {
                            m_dtUsers.DefaultView.RowFilter = "Manufacturer = true";
                        }
                        else
                        {
                            m_dtUsers.DefaultView.RowFilter = "";
                        }

                        // Runs after the filter is set, so it walks only the rows now visible;
                        // setting each tick raises dgvUsers_CellValueChanged, which finds the
                        // table already matching.
                        foreach (DataGridViewRow row in dgvUsers.Rows)
                        {
                            string sUserID = "";
                            if (row.Cells["UserID"].Value != DBNull.Value)
                            {
                                if (row.Cells["UserID"].Value != null)
                                {
                                    sUserID = (string)row.Cells["UserID"].Value.ToString();
                                    row.Cells["dgvcUserChecked"].Value = oWebPartSavedUsers.Contains(sUserID);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception oExc)
            {
                ErrorHandler oEH = new ErrorHandler(oExc);
                oEH.ShowDialog();
                oEH.Dispose();
            }
        }

        private void dgvUsers_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            // Commits the edit at once so the change reaches CellValueChanged on the click rather
            // than when the cell loses focus.
            if (e.ColumnIndex == 0)
            {
                if (e.RowIndex >= 0)
                    this.dgvUsers.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Any Added, Modified or Deleted row in either table counts; the link table is checked
        /// only when the parts table has no change.
        /// </summary>
        public bool DataHasBeenModified()
        {
            //Check whether anything's been modified.
            bool bIsModified = false;
            foreach (DataRow drRow in m_dtWebParts.Rows)
            {
                if (drRow.RowState != DataRowState.Unchanged)
                {
                    bIsModified = true;
                    break;
                }
            }
            if (!bIsModified)
            {
                foreach (DataRow drRow in m_dtWebPartsToUsers.Rows)
                {
                    if (drRow.RowState != DataRowState.Unchanged)
                    {
                        bIsModified = true;
                        break;
                    }
                }
            }
            return bIsModified;
        }

        private void dgvMain_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            ErrorHandler oEH = new ErrorHandler(e.Exception);
            oEH.ShowDialog();
            oEH.Dispose();
        }

        /// <summary>
        /// Display only: Manufacturer is shown as a boolean and DBNull as false, while the stored
        /// value stays as it is.
        /// </summary>
        private void dgvUsers_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0)
            {
                if (this.dgvUsers.Columns[e.ColumnIndex].Name == "Manufacturer")
                {
                    if (e.Value != DBNull.Value)
                    {
                        e.Value = Convert.ToBoolean(e.Value);
                    }
                    else
                    {
                        e.Value = false;
                    }
                }
            }
        }

        private void dgvMain_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            //This is the only place that we could have actually changed the value ourselves
            if (!m_IsLoading)
            {
                if (!m_CellValueChanging)
                {
                    if (e.RowIndex > -1)
                    {
                        // The first edit on a new row gives it a new GUID ID and shows its (empty)
                        // user list.
                        if (dgvMain.Rows[e.RowIndex].Cells["ID"].Value == DBNull.Value || dgvMain.Rows[e.RowIndex].Cells["ID"].Value == null)
                        {
                            //Need to make up a GUID for a new web part.
                            m_sCurrentWebPartID = Guid.NewGuid().ToString();
                            // The guard makes the nested CellValueChanged from writing the ID
                            // return at once.
                            m_CellValueChanging = true;
                            dgvMain.Rows[e.RowIndex].Cells["ID"].Value = m_sCurrentWebPartID;
                            m_CellValueChanging = false;
                            SelectedWebPartChanged();
                        }
                        // Changing AllowDealer changes which users are listed, so the list is
                        // rebuilt.
                        if (dgvMain.Columns[e.ColumnIndex].Name == "AllowDealer")
                        {
                            SelectedWebPartChanged();
                        }

                    }
                }
            }
        }

        private void dgvMain_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
        }

        private void dgvMain_RowLeave(object sender, DataGridViewCellEventArgs e)
        {
        }

        private void dgvMain_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            // Commits the AllowDealer checkbox on click so dgvMain_CellValueChanged refilters the
            // users at once.
            if (e.ColumnIndex > 0 && dgvMain.Columns[e.ColumnIndex].Name == "AllowDealer")
            {
                if (e.RowIndex >= 0)
                this.dgvMain.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

    }
}
