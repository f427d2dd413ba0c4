/*
 * Edits the rows of the DashboardReportSetup table in a grid. Initialize must come first, because
 * it creates the retry wrapper that LoadData and SaveData run their SQL through. LoadData fills
 * m_dtReports, binds it and adds a type combo column on the first load only. The user then edits
 * the bound table, RowValidating fills in a missing type, and DataHasBeenModified reports pending
 * edits. SaveData writes them back in one transaction and then marks the table unchanged. Failures
 * are shown in an ErrorHandler dialog rather than thrown to the caller.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.GeneralUI
{
    public partial class ctlDashboardReportSetup : UserControl
    {
        // fields
        private string m_sCenterPointConnectionString;
        private DataTable m_dtReports;
        /// <summary>
        /// Lookup table of report types: two rows, TypeID 0 and 1, named from DashboardReportTypes.
        /// The combo column uses it to map the byte ReportType to a display name.
        /// </summary>
        private DataTable m_dtTypes;
        private Color m_oAltRowColor;
        /// <summary>
        /// Set after the first successful load, so the combo column and the column layout are added
        /// only once. Without it, each reload would add another TypeCombo column.
        /// </summary>
        private bool m_LoadedOnce;
        private SqlServerRetry m_Retry;
        /// <summary>
        /// Shared by the load query and the schema query in SaveData, so the command builder sees
        /// the same columns the grid was filled with.
        /// </summary>
        private const string REPORT_FIELDS = "ID, ReportName, ReportType, SecurityString, BackendName";
        public ctlDashboardReportSetup()
        {
            InitializeComponent();
        }

        // properties
        public Color AlternateRowColor
        {
            get { return m_oAltRowColor; }
            set
            {
                m_oAltRowColor = value;
                dgvMain.AlternatingRowsDefaultCellStyle.BackColor = m_oAltRowColor;
            }
        }

        // methods
        public void Initialize(string CenterPointConnectionString)
        {
            m_sCenterPointConnectionString = CenterPointConnectionString;
            m_Retry = new SqlServerRetry(CenterPointConnectionString);
        }
        public void LoadData()
        {
            try
            {
                m_dtReports = m_Retry.ExecuteWithRetry(conn =>
                {
                    // add a table for the types
                    m_dtTypes = new DataTable("Types");
                    m_dtTypes.Columns.Add("TypeID", typeof(byte));
                    m_dtTypes.Columns.Add("TypeName", typeof(string));
                    // Produces ids 0 and 1, each named by casting the index to
                    // DashboardReportTypes.
                    for (int iTypes = 0; iTypes < 2; iTypes++)
                    {
                        m_dtTypes.Rows.Add(
                                new object[] { iTypes, ((DashboardReportTypes)iTypes).ToString() }
                                );
                    }

                    SqlDataAdapter da = new SqlDataAdapter(new SqlCommand(string.Format("SELECT {0} FROM DashboardReportSetup ORDER BY ReportName", REPORT_FIELDS), conn));
                    m_dtReports = new DataTable();
                    da.Fill(m_dtReports);
                    return m_dtReports;
                });

                // Set the datasource
                dgvMain.DataSource = m_dtReports;

                // bind the column so combobox has a value
                if (!m_LoadedOnce)
                {
                    // The data-bound columns exist once DataSource is set, so the loop below can
                    // find them by name. The combo column keeps the types table built on this
                    // first load.
                    DataGridViewComboBoxColumn cmbCol = new DataGridViewComboBoxColumn();
                    cmbCol.Name = "TypeCombo";
                    cmbCol.HeaderText = "Type";
                    dgvMain.Columns.Add(cmbCol);
                    cmbCol.DataSource = m_dtTypes;
                    // DisplayIndex counts hidden columns too. With ID at 0 and ReportName at 1,
                    // the combo appears right after Display Name.
                    cmbCol.DisplayIndex = 2;
                    cmbCol.ValueMember = "TypeID";
                    cmbCol.DisplayMember = "TypeName";
                    // Ties the combo to the ReportType field, so choosing a name writes its TypeID
                    // back to the row. The raw ReportType column is hidden below.
                    cmbCol.DataPropertyName = "ReportType";
                    cmbCol.FlatStyle = FlatStyle.Flat;

                    // Data grid view stuff that only happens once
                    for (int iCols = 0; iCols < dgvMain.Columns.Count; iCols++)
                    {
                        switch (dgvMain.Columns[iCols].Name)
                        {
                            case "ID":
                                dgvMain.Columns[iCols].Visible = false;
                                break;
                            case "ReportName":
                                dgvMain.Columns[iCols].Width = 250;
                                dgvMain.Columns[iCols].HeaderText = "Display Name";
                                break;
                            case "SecurityString":
                                dgvMain.Columns[iCols].Width = 150;
                                dgvMain.Columns[iCols].HeaderText = "Security String";
                                break;
                            case "ReportType":
                                dgvMain.Columns[iCols].Visible = false;
                                break;
                            case "BackendName":
                                dgvMain.Columns[iCols].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill; ;
                                dgvMain.Columns[iCols].HeaderText = "Report Name";
                                break;
                            default:
                                break;
                        }
                    }
                    m_LoadedOnce = true;
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oEx = new ErrorHandler(ex);
                oEx.ShowDialog();
                oEx.Dispose();
            }
        }
        public void SaveData()
        {
            try
            {
                m_Retry.ExecuteWithRetry((conn, trans) =>
                {
                    // WHERE 1=0 returns no rows, only the schema. SqlCommandBuilder needs that
                    // schema to generate the INSERT, UPDATE and DELETE commands used by Update.
                    SqlDataAdapter da = new SqlDataAdapter(new SqlCommand(string.Format("SELECT {0} FROM DashboardReportSetup WHERE 1=0", REPORT_FIELDS), conn, trans));
                    new SqlCommandBuilder(da);
                    // Rows keep their Added, Modified or Deleted state during Update. If the
                    // transaction fails, the catch below is reached with every edit still pending
                    // and DataHasBeenModified still true.
                    da.AcceptChangesDuringUpdate = false;
                    // On success the changes are accepted after the transaction, so
                    // DataHasBeenModified returns false afterwards.
                    da.Update(m_dtReports);
                });
                m_dtReports.AcceptChanges();
            }
            catch (Exception ex)
            {
                ErrorHandler oEx = new ErrorHandler(ex);
                oEx.ShowDialog();
                oEx.Dispose();
            }
        }
        /// <summary>
        /// Requires LoadData to have run, since m_dtReports is null before that. Added, modified
        /// and deleted rows all count, and the scan stops at the first one found.
        /// </summary>
        public bool DataHasBeenModified()
        {
            bool bModified = false;
            foreach (DataRow oRow in m_dtReports.Rows)
            {
                if (oRow.RowState != DataRowState.Unchanged)
                {
                    bModified = true;
                    break;
                }
            }

            return bModified;
        }

        // event handlers
        private void dgvMain_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            ErrorHandler oEx = new ErrorHandler(e.Exception);
            oEx.ShowDialog();
            oEx.Dispose();
        }
        private void dgvMain_RowLeave(object sender, DataGridViewCellEventArgs e)
        {

        }
        /// <summary>
        /// Only rows with a non-empty ReportName are checked. Such a row with no type gets TypeID
        /// 0; one that has a type gets its error text cleared. Rows without a name pass through
        /// unchanged.
        /// </summary>
        private void dgvMain_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            DataGridViewRow dgrCurrRow = dgvMain.Rows[e.RowIndex];
            object objReport = dgrCurrRow.Cells["ReportName"].Value;
            if (objReport != null && objReport != DBNull.Value && objReport.ToString().Length > 0)
            {
                object objReportType = dgrCurrRow.Cells["TypeCombo"].Value;
                if (objReportType == null || objReportType == DBNull.Value || objReportType.ToString().Length == 0)
                {
                    dgrCurrRow.Cells["TypeCombo"].Value = 0;
                }
                else
                {
                    dgrCurrRow.ErrorText = "";
                }

            }
        }
    }
}
