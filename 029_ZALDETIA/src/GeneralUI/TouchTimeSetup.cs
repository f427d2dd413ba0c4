/*
 * Lets the user pick one of four touch-time categories from a combo box, loads that category's
 * rows into a read-only grid, and adds, edits or deletes rows through a separate edit dialog. The
 * combo box index is kept in m_iCurrentIndex and cast to TouchTimesContext everywhere, so the
 * order of Items.Add in Initialize must match the enum's numeric order. Each data call branches on
 * User.Manufacturer: RemoteDataAccessSQL returns its result, while RemoteDataAccess fills a ref
 * parameter. The Load handler must run first, because it sets the license ID that every fetch uses
 * and then fills the combo box, which triggers the first load.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Allows viewing and editing of the system's configurable
    /// touch times.
    /// </summary>
    public partial class TouchTimeSetup : Form
    {
        #region Constants
        /// <summary>
        /// Help file and topic given to the HelpProvider in the constructor, so pressing help opens
        /// this topic.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion

        #region Fields

        /// <summary>
        /// AppObject is used to store the parent applications state
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// Combo box index of the category shown, cast to TouchTimesContext when loading, editing
        /// or deleting; it is -1 until the first category is selected.
        /// </summary>
        private int m_iCurrentIndex;

        /// <summary>
        /// License ID that Load obtains from GetUserLicense; it is passed to every fetch of grid
        /// data.
        /// </summary>
        private int m_iLicenseID;

        /// <summary>
        /// This allows the form to show popup help
        /// </summary>
        private HelpProvider hpHelpProvider;

        #endregion

        #region Private Structure

        /// <summary>
        /// Snapshot of the grid's sort, taken before the DataSource is replaced and reapplied
        /// afterwards; SortColumnName stays null when SortOrder is None.
        /// </summary>
        private struct GridStateInfo
        {
            public string SortColumnName { get; set; }
            public SortOrder SortOrder { get; set; }
        }

        #endregion

        #region Constructors/Destructors

        /// <summary>
        /// TouchTimeSetup constructor
        /// </summary>
        /// <param name="AppObject">Client application state object</param>
        public TouchTimeSetup(clsApplicationObject AppObject)
        {
            m_oAppObject = AppObject;
            InitializeComponent();

            // Will display the popup help
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            // Keyword, navigator and ShowHelp together make the form's help open HELP_FILE_TOPIC
            // as a topic page in HELP_FILE_NAME.
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #endregion

        #region Public Members
        #endregion

        #region Protected Members

        /// <summary>
        /// Loads required data
        /// </summary>
        private void Initialize()
        {
            this.dgvTouchTimes.AlternatingRowsDefaultCellStyle.BackColor = m_oAppObject.AppConfig.AlternateRowColor;
            // Starts at -1 so that setting SelectedIndex to 0 below differs from it and the change
            // handler loads data.
            m_iCurrentIndex = -1;
            cboTouchTime.Items.Add(GetDisplayName(TouchTimesContext.TouchTimes));
            cboTouchTime.Items.Add(GetDisplayName(TouchTimesContext.Services));
            cboTouchTime.Items.Add(GetDisplayName(TouchTimesContext.Components));
            cboTouchTime.Items.Add(GetDisplayName(TouchTimesContext.Problems));
            // Raises cboTouchTime_SelectedIndexChanged, which loads the first category (index 0).
            cboTouchTime.SelectedIndex = 0;
        }

        #endregion

        #region Private Members

        /// <summary>
        /// Replaces the grid's DataSource with the current category's rows. With KeepCurrentState
        /// true, the user's sort is saved beforehand and restored afterwards; with false, the grid
        /// is sorted ascending by its second column.
        /// </summary>
        private void LoadTouchTimeData(bool KeepCurrentState)
        {
            GridStateInfo oState = new GridStateInfo();

            if (KeepCurrentState)
            {
                //Before setting DataSource, save sort order and sorted column.
                //This is becuase otherwise there would be no way to differentiate
                //between an unsorted grid and a grid sorted by Type.
                oState = SaveState();
            }

            var myDS = new DataSet();
            // The enum value picks the stored procedure; for example, index 2 gives Components and
            // "GetAllTouchTimeComponents".
            var sStoredProcedure = GetStoredProcedure((TouchTimesContext) m_iCurrentIndex);
            if (m_oAppObject.User.Manufacturer == true)
            {
                myDS = m_oAppObject.RemoteDataAccessSQL.GetDataSetFromLicensedProcedure(sStoredProcedure, m_iLicenseID);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetDataSetFromLicensedProcedure(sStoredProcedure, m_iLicenseID, ref myDS);
            }
            // If nothing came back, the grid keeps its previous DataSource and sort.
            if ((myDS != null) && (myDS.Tables.Count > 0))
            {
                dgvTouchTimes.DataSource = myDS.Tables[0];
                if (KeepCurrentState)
                {
                    //Set sort to what it was before setting DataSource.
                    LoadState(oState);
                }
                else
                {
                    //Automatically sort the grid by Type if we're not loading
                    //data from an already set column sorted grid.
                    if (dgvTouchTimes.RowCount > 0 && dgvTouchTimes.ColumnCount > 1)
                    {
                        oState.SortOrder = SortOrder.Ascending;
                        // Column 0 is colID, the frozen ID column from the designer, so the
                        // default sort uses the first column after it.
                        oState.SortColumnName = dgvTouchTimes.Columns[1].Name;
                        LoadState(oState);
                    }
                }
            }
        }
        #endregion

        #region Event Handlers

        private void TouchTimeSetup_Load(object sender, EventArgs e)
        {
            if (m_oAppObject != null)
            {
                // Must precede Initialize, since Initialize triggers the first load, which passes
                // m_iLicenseID.
                m_iLicenseID = m_oAppObject.GetUserLicense(LicensedModules.TouchTimes.ToString());
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    this.Initialize();
                }
                finally
                {
                    // Restored in finally, so the wait cursor does not stay if loading throws.
                    this.Cursor = Cursors.Default;
                }
            }
            else
            {
                // This branch runs only when no application object was passed; the form is hidden
                // and its result set to Cancel, so a ShowDialog caller sees Cancel.
                this.Hide();
                ZALDETIABox.Show(Strings.YouAreNotLicensedToAccessTouchTimeConfiguration, Strings.Error);
                DialogResult = DialogResult.Cancel;
            }
        }

        private void cboTouchTime_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Reselecting the same index does nothing, which avoids a second fetch.
            if (m_iCurrentIndex != cboTouchTime.SelectedIndex)
            {
                m_iCurrentIndex = cboTouchTime.SelectedIndex;
                LoadTouchTimeData(false);
                if (dgvTouchTimes.Rows.Count > 0)
                {
                    dgvTouchTimes.Rows[0].Selected = true;
                }
            }
        }

        /// <summary>
        /// Combo box text for each category; TouchTimes and any value not listed fall to "Touch
        /// times".
        /// </summary>
        private String GetDisplayName(TouchTimesContext eContext)
        {
            switch (eContext)
            {
                case TouchTimesContext.Services:
                    return "Touch time services";
                case TouchTimesContext.Components:
                    return "Touch time components";
                case TouchTimesContext.Problems:
                    return "Touch time problems";
                default:
                    return "Touch times";
            }
        }

        /// <summary>
        /// Maps a category to the stored procedure that LoadTouchTimeData runs for it; the default
        /// covers TouchTimes.
        /// </summary>
        private String GetStoredProcedure(TouchTimesContext eContext)
        {
            switch (eContext)
            {
                case TouchTimesContext.Services:
                    return "GetAllTouchTimeServices";
                case TouchTimesContext.Components:
                    return "GetAllTouchTimeComponents";
                case TouchTimesContext.Problems:
                    return "GetAllTouchTimeProblems";
                default:
                    return "GetAllTouchTimes";
            }
        }

        /// <summary>
        /// Maps a category to a delete procedure name, following the same pattern as
        /// GetStoredProcedure.
        /// </summary>
        private String DeleteStoredProcedure(TouchTimesContext eContext)
        {
            switch (eContext)
            {
                case TouchTimesContext.Services:
                    return "DeleteTouchTimeService";
                case TouchTimesContext.Components:
                    return "DeleteTouchTimeComponent";
                case TouchTimesContext.Problems:
                    return "DeleteTouchTimeProblem";
                default:
                    return "DeleteTouchTime";
            }
        }

        /// <summary>
        /// SortedColumn is read only when the grid is sorted, because it is null when SortOrder is
        /// None.
        /// </summary>
        private GridStateInfo SaveState()
        {
            GridStateInfo oState = new GridStateInfo();
            oState.SortOrder = dgvTouchTimes.SortOrder;
            if (oState.SortOrder != SortOrder.None)
            {
                oState.SortColumnName = dgvTouchTimes.SortedColumn.Name;
            }
            return oState;
        }

        private void LoadState(GridStateInfo oState)
        {
            // Skipped when there was no sort or when the reloaded data lacks the column. For
            // example, a grid sorted descending by "Name" before a delete is sorted descending by
            // "Name" again after the reload.
            if (oState.SortOrder != SortOrder.None && dgvTouchTimes.Columns.Contains(oState.SortColumnName))
            {
                ListSortDirection eDirection;
                if (oState.SortOrder == SortOrder.Ascending)
                {
                    eDirection = ListSortDirection.Ascending;
                }
                else
                {
                    eDirection = ListSortDirection.Descending;
                }
                this.dgvTouchTimes.Sort(dgvTouchTimes.Columns[oState.SortColumnName], eDirection);
            }
        }

        private void mnuDelete_Click(object sender, EventArgs e)
        {
            // Without a selected row the menu item does nothing.
            if (dgvTouchTimes.SelectedRows.Count > 0)
            {
                var eContext = (TouchTimesContext) m_iCurrentIndex;
                // The ID comes from the first cell, colID, which is bound to the "ID" field.
                int iID = Convert.ToInt32(dgvTouchTimes.SelectedRows[0].Cells[0].Value);

                bool bInUse = false;
                if (m_oAppObject.User.Manufacturer == true)
                {
                    bInUse = m_oAppObject.RemoteDataAccessSQL.TouchTimeInUse(eContext, iID);
                }
                else
                {
                    // This path reports the result through the ref argument; bInUse stays false
                    // unless the call sets it.
                    m_oAppObject.RemoteDataAccess.TouchTimeInUse(eContext, iID, ref bInUse);
                }

                // An item reported as in use is left in place, and only a message is shown.
                if (bInUse == true)
                {
                    ZALDETIABox.Show(Strings.TheSelectedItemIsInUseAndMayNotBeDeleted, Strings.DataVerification);
                }
                else
                {
                    if (m_oAppObject.User.Manufacturer == true)
                    {
                        m_oAppObject.RemoteDataAccessSQL.DeleteTouchTime(eContext, iID);
                    }
                    else
                    {
                        m_oAppObject.RemoteDataAccess.DeleteTouchTime(eContext, iID);
                    }

                    // Reloads with the sort kept, then selects the first row, since the deleted
                    // row is gone.
                    LoadTouchTimeData(true);
                    if (dgvTouchTimes.Rows.Count > 0)
                    {
                        dgvTouchTimes.Rows[0].Selected = true;
                    }
                }
            }
        }

        private void mnuEdit_Click(object sender, EventArgs e)
        {
            if (dgvTouchTimes.SelectedRows.Count > 0)
            {
                int iID = Convert.ToInt32(dgvTouchTimes.SelectedRows[0].Cells[0].Value);
                // The edit dialog gets the row's ID and the current category; the grid is reloaded
                // only if the dialog returns OK.
                TouchTimeEdit oFrm = new TouchTimeEdit(m_oAppObject, iID, (TouchTimesContext) m_iCurrentIndex);
                if (oFrm.ShowDialog() == DialogResult.OK)
                {
                    LoadTouchTimeData(true);
                    // After the reload the edited row may have moved under the kept sort, so it is
                    // found again by matching its ID.
                    foreach (DataGridViewRow dvrRow in dgvTouchTimes.Rows)
                    {
                        Object oKey = dvrRow.Cells[0].Value;
                        // Rows whose ID cell is null are skipped, which keeps Convert.ToInt32 from
                        // being called on them.
                        if (oKey != null && Convert.ToInt32(oKey) == iID)
                        {
                            dvrRow.Selected = true;
                        }
                    }
                }
            }
        }

        private void mnuAdd_Click(object sender, EventArgs e)
        {
            // Opens the same dialog as Edit, passing 0 where Edit passes the selected row's ID.
            TouchTimeEdit oFrm = new TouchTimeEdit(m_oAppObject, 0, (TouchTimesContext) m_iCurrentIndex);
            if (oFrm.ShowDialog() == DialogResult.OK)
            {
                LoadTouchTimeData(true);
                if (dgvTouchTimes.Rows.Count > 0)
                {
                    // The first row is selected after the reload, not the new item's row.
                    dgvTouchTimes.Rows[0].Selected = true;
                }
            }
        }
        #endregion
    }
}
