/*
 * Lets a user view and edit touch time pricing rows in a grid and save them as one full set for
 * the user's license. The constructor takes the application object, the touch time configuration
 * and the license ID. On Load, Initialize fills the type and crew-size choices from the
 * configuration and then loads the stored pricing, through one of two data-access objects picked
 * by User.Manufacturer. Cell edits, added rows and deleted rows set a shared dirty flag. On OK,
 * ValidateData turns the grid into m_lTouchTimesForSave, and SaveData deletes and rewrites the
 * stored pricing from that list, so validation must run right before saving.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using System.Globalization;
using Strings = ZALDETIA.GeneralUI.GeneralUIResources.Strings;


namespace ZALDETIA.GeneralUI
{
    public partial class TouchTimePricingSetup : Form
    {
        #region ==================================================   Constants
        /// <summary>
        /// Back colour for cells the user changed, and for cells whose stored value was replaced on
        /// load because it is not among the configured choices.
        /// </summary>
        private Color EDIT_COLOR = Color.Red;
        #endregion

        #region ================================================    Private Data

        clsApplicationObject m_oAppObject;
        TouchTimeConfiguration m_oTTConfig;
        /// <summary>
        /// Rebuilt from scratch by each ValidateData call and read by SaveData; after a failed
        /// validation it holds only the rows checked before the error.
        /// </summary>
        TouchTimePricingList m_lTouchTimesForSave;
        /// <summary>
        /// Cell text captured in CellBeginEdit and compared in CellEndEdit; an empty string stands
        /// for a null cell, so null and empty count as equal.
        /// </summary>
        string m_sValueBeforeEdit;
        /// <summary>
        /// Set by load-time substitutions, Add, Delete and changed edits; when it is still false,
        /// OK closes the form without validating or saving.
        /// </summary>
        bool m_bPricingDirty = false;    //Represents if the pricing has changed or not
        /// <summary>
        /// License ID for the DriverOperations module; it is passed to every get, delete and update
        /// of pricing, so it decides which set of rows this form reads and replaces.
        /// </summary>
        int m_iLicenseID;

        #endregion;
        #region Help Info

        private HelpProvider hpHelpProvider;

        // Name of the help file
        private const string HELP_FILE_NAME = "CenterPoint.chm";


        // URL of the topic for this form
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";


        #endregion
        #region Constructors
        /// <summary>
        /// Dereferences AppObject before InitializeComponent, so the caller must pass a non-null
        /// object. The form's columns do not exist until InitializeComponent runs.
        /// </summary>
        public TouchTimePricingSetup(clsApplicationObject AppObject)
        {
            m_oAppObject = AppObject;
            m_oTTConfig = AppObject.AppConfig.TouchTimeConfiguration;
            m_iLicenseID = AppObject.GetUserLicense(LicensedModules.DriverOperations.ToString());

            InitializeComponent();

            //Help implementation
            hpHelpProvider = new HelpProvider();
            // Pressing F1 or the title-bar help button opens the compiled help file at the topic
            // for this form.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        #endregion
        #region Initialize

        /// <summary>
        /// Fills the combo columns before loading rows, because LoadTouchTimePricing checks stored
        /// values against these items. Columns left with no items are then hidden, and the
        /// min-charge and cutoff columns are hidden when the configuration asks for it.
        /// </summary>
        private void Initialize()
        {
            //populate Type and Crew lists with values from the config
            if (m_oTTConfig.RateTypes.Count > 0)
            {
                foreach(int i in m_oTTConfig.RateTypes)
                {
                    // Rate types are stored as ints and shown by enum name; ValidateData parses
                    // the name back. The Contains check keeps a repeated config value from adding
                    // the same choice twice.
                    TouchTimeRateType oType = (TouchTimeRateType)i;
                    if (!colType.Items.Contains(oType.ToString()))
                    {
                        colType.Items.Add(oType.ToString());
                    }
                }
            }
            else
            {
                //if there are no rate types available then set the column to readonly
                colType.ReadOnly = true;
            }

            if (m_oTTConfig.CrewSizes.Count > 0)
            {
                foreach(int i in m_oTTConfig.CrewSizes)
                {
                    // Crew sizes go in as strings, so the cell values compared and converted later
                    // are strings such as "3".
                    colCrewSize.Items.Add(i.ToString());
                }
            }
            else
            {
                //if there are no possible crew sizes then set the column to readonly
                colCrewSize.ReadOnly = true;
            }

            // Must follow the item filling above; if it ran first, every stored type and crew size
            // would fail the Contains test.
            LoadTouchTimePricing();

            if (colCrewSize.Items.Count == 0)
            {
                colCrewSize.Visible = false;
            }

            if (colType.Items.Count == 0)
            {
                colType.Visible = false;
            }

            if (m_oTTConfig.HideFactor)
            {
                colMinCharge.Visible = false;
            }

            if (m_oTTConfig.HideCutoff)
            {
                colMinCutoff.Visible = false;
            }
        }

        /// <summary>
        /// Adds one grid row per stored pricing record, fetched from RemoteDataAccessSQL for
        /// manufacturer users or filled by ref through RemoteDataAccess otherwise. Min charge and
        /// cutoff values of zero or less are left blank, and ValidateData saves a blank as 0. A
        /// stored type or crew size missing from the configured choices is replaced by the first
        /// choice, coloured red and marked dirty, so OK saves the replacement. Example: stored crew
        /// size 5 with configured sizes 2 and 3 shows "2" in red.
        /// </summary>
        private void LoadTouchTimePricing()
        {
            TouchTimePricingList lPricing = new TouchTimePricingList();
            if (m_oAppObject.User.Manufacturer)
            {
                lPricing = m_oAppObject.RemoteDataAccessSQL.GetTouchTimePricing(null, null, m_iLicenseID);
            }
            else
            {
                m_oAppObject.RemoteDataAccess.GetTouchTimePricing(null, null,m_iLicenseID, ref lPricing);
            }
            foreach (TouchTimePricing oPricing in lPricing)
            {
                DataGridViewRow r = dgvPricing.Rows[dgvPricing.Rows.Add()];
                // Shown as a currency string, for example 12.5 as "$12.50" under en-US;
                // ValidateData and CellEndEdit parse with NumberStyles.Currency, so the symbol is
                // accepted.
                r.Cells[colRate.Name].Value = oPricing.Rate.ToString("c");
                r.Cells[colInterval.Name].Value = oPricing.Interval.ToString();
                if (oPricing.MinChargeFactor > 0)
                {
                    r.Cells[colMinCharge.Name].Value = oPricing.MinChargeFactor.ToString();
                }
                if (oPricing.MinChargeCutoff > 0)
                {
                    r.Cells[colMinCutoff.Name].Value = oPricing.MinChargeCutoff.ToString();
                }

                if (colType.Items.Contains(oPricing.RateType.ToString()))
                {
                    r.Cells[colType.Name].Value = oPricing.RateType.ToString();
                }
                else if (colType.Items.Count > 0)
                {
                    r.Cells[colType.Name].Value = colType.Items[0];
                    r.Cells[colType.Name].Style.BackColor = EDIT_COLOR;
                    m_bPricingDirty = true;
                }

                if (colCrewSize.Items.Contains(oPricing.CrewSize.ToString()))
                {
                    r.Cells[colCrewSize.Name].Value = oPricing.CrewSize.ToString();
                }
                else if (colCrewSize.Items.Count > 0)
                {
                    r.Cells[colCrewSize.Name].Value = colCrewSize.Items[0];
                    r.Cells[colCrewSize.Name].Style.BackColor = EDIT_COLOR;
                    m_bPricingDirty = true;
                }
            }
        }

        #endregion
        #region ValidateData
        /// <summary>
        /// Checks rows in grid order and stops at the first bad one, showing a message with the
        /// 1-based row number and returning false. Crew size must be at most 250. Rate is required
        /// and must not be negative. Interval is required and must be a positive whole number. Min
        /// charge and cutoff may be blank, which gives 0; otherwise they must be positive whole
        /// numbers. Each (crew size, rate type) pair may appear only once.
        /// </summary>
        private bool ValidateData()
        {
            m_lTouchTimesForSave = new TouchTimePricingList();
            for (int i = 0; i < dgvPricing.Rows.Count; i++)
            {
                int iTempData;
                DataGridViewRow r = dgvPricing.Rows[i];
                TouchTimePricing oPricing = new TouchTimePricing();

                if (colCrewSize.Items.Count > 0)
                {
                    // Cell values are the item strings, so "3" gives 3; Convert.ToInt32 turns a
                    // null object into 0.
                    iTempData = Convert.ToInt32(r.Cells[colCrewSize.Name].Value);

                    if (iTempData > 250)
                    {
                        ZALDETIABox.Show("'" + colCrewSize.HeaderText + Strings.MustBeLessThat250, Strings.InvalidData);
                        return false;
                    }
                    
                    oPricing.CrewSize = iTempData;
                }

                if (colType.Items.Count > 0 && r.Cells[colType.Name].Value != null)
                {
                    // Skipped when the column has no items or the cell is empty, so the row keeps
                    // the rate type a new TouchTimePricing starts with.
                    oPricing.RateType = (TouchTimeRateType)Enum.Parse(typeof(TouchTimeRateType), r.Cells[colType.Name].Value.ToString());
                }

                if (r.Cells[colRate.Name].Value == null)
                {
                    ZALDETIABox.Show(Strings.Column +
                        colRate.HeaderText +
                        Strings.InRow +
                        (i + 1).ToString() +
                        Strings.IsMissingRequiredData,
                        Strings.InvalidData);
                    return false;
                }

                Single fTemp;
                // Currency style accepts a symbol and group separators in the current culture, so
                // "$1,234.50" parses to 1234.5 under en-US.
                if (!Single.TryParse(r.Cells[colRate.Name].Value.ToString(), NumberStyles.Currency, CultureInfo.CurrentCulture, out fTemp))
                {
                    ZALDETIABox.Show(Strings.PleaseEnterAValidDollarAmountForColumn + 
                        colRate.HeaderText + 
                        Strings.InRow + 
                        (i + 1).ToString() + 
                        ".", 
                        Strings.InvalidData);
                    return false;
                }
                if (fTemp < 0)
                {
                    ZALDETIABox.Show("'" + colRate.HeaderText + Strings.MustBeAPositiveNumber, Strings.InvalidData);
                    return false;
                }
                oPricing.Rate = fTemp;

                iTempData = 0;
                if (r.Cells[colInterval.Name].Value == null)
                {
                    ZALDETIABox.Show(Strings.Column +
                        colInterval.HeaderText +
                        Strings.InRow +
                        (i + 1).ToString() +
                        Strings.IsMissingRequiredData,
                        Strings.InvalidData);
                    return false;
                }
                if (!Int32.TryParse(r.Cells[colInterval.Name].Value.ToString(), out iTempData))
                {
                    ZALDETIABox.Show(Strings.Column +
                        colInterval.HeaderText +
                        Strings.InRow +
                        (i + 1).ToString() +
                        Strings.MustContainAValidWholeNumber,
                        Strings.InvalidData);
                    return false;
                }
                if (iTempData <= 0)
                {
                    ZALDETIABox.Show("'" + colInterval.HeaderText + Strings.MustBeAPositiveNumber, Strings.InvalidData);
                    return false;
                }
                oPricing.Interval = iTempData;

                // The reset matters: when the optional cell is blank, TryParse is not called and
                // the 0 here is what gets saved, not the interval left over from above.
                iTempData = 0;
                if (r.Cells[colMinCharge.Name].Value != null && !string.IsNullOrEmpty(r.Cells[colMinCharge.Name].Value.ToString()))
                {
                    if (!Int32.TryParse(r.Cells[colMinCharge.Name].Value.ToString(), out iTempData) || iTempData <= 0)
                    {
                        ZALDETIABox.Show(Strings.Column +
                            colMinCharge.HeaderText +
                            Strings.InRow +
                            (i + 1).ToString() +
                            Strings.DoesNotContainAPositiveWholeNumber,
                            Strings.InvalidData);
                        return false;
                    }
                }

                // Examples: blank gives 0, "3" gives 3, while "0", "-1" or "2.5" are rejected
                // above.
                oPricing.MinChargeFactor = iTempData;

                iTempData = 0;
                if (r.Cells[colMinCutoff.Name].Value != null && !string.IsNullOrEmpty(r.Cells[colMinCutoff.Name].Value.ToString()))
                {
                    if (!Int32.TryParse(r.Cells[colMinCutoff.Name].Value.ToString(), out iTempData) || iTempData <= 0)
                    {
                        ZALDETIABox.Show(Strings.Column +
                            colMinCutoff.HeaderText +
                            Strings.InRow +
                            (i + 1).ToString() +
                            Strings.DoesNotContainAPositiveWholeNumber,
                            Strings.InvalidData);
                        return false;
                    }
                }
                oPricing.MinChargeCutoff = iTempData;

                TouchTimePricing oTemp;
                // Compares only with rows already accepted, so the message names the later of two
                // clashing rows; for example, crew size 2 with the same type in rows 1 and 3 fails
                // at row 3.
                if ((oTemp = m_lTouchTimesForSave.Find(delegate(TouchTimePricing oTT) { return (oTT.CrewSize == oPricing.CrewSize && oTT.RateType == oPricing.RateType); })) != null)
                {
                    string sError = string.Empty;
                    // With both columns empty, every row keeps the same default crew size and
                    // type, so any second row collides.
                    if (colCrewSize.Items.Count == 0 && colType.Items.Count == 0)
                    {
                        sError = Strings.YourCurrentConfigurationDoesNotAllowForMoreThanOneRateToBeEntered;
                    }
                    else
                    {
                        sError = Strings.The;
                        if (colCrewSize.Items.Count > 0)
                        {
                            sError = sError + "'" + colCrewSize.HeaderText + "'";
                            if (colType.Items.Count > 0)
                            {
                                sError = sError + Strings.And + colType.HeaderText + "'";
                            }
                        }
                        else
                        {
                            sError = sError + "'" + colType.HeaderText + "'";
                        }

                        sError = sError + Strings.MustBeUniqueRow + (i + 1).ToString() + Strings.ContainsDataThatIsAlreadyInAPreviousRow;
                    }
                    ZALDETIABox.Show(sError, Strings.InvalidData);
                    return false;
                }

                m_lTouchTimesForSave.Add(oPricing);
            }

            return true;
        }

        #endregion
        #region SaveData
        /// <summary>
        /// Deletes all stored pricing for the license and then writes each validated row, so the
        /// grid becomes the whole stored set and rows removed in the grid vanish; an empty list
        /// leaves no pricing. It uses the same manufacturer branch as loading and relies on
        /// ValidateData having just rebuilt m_lTouchTimesForSave.
        /// </summary>
        private void SaveData()
        {
            if (m_oAppObject.User.Manufacturer)
            {
                //clear current touch time pricing in the database
                m_oAppObject.RemoteDataAccessSQL.DeleteTouchTimePricing(null, null, m_iLicenseID);
                foreach (TouchTimePricing oPricing in m_lTouchTimesForSave)
                {
                    m_oAppObject.RemoteDataAccessSQL.UpdateTouchTimePricing(oPricing,m_iLicenseID);
                }
            }
            else
            {
                //clear current touch time pricing in the database
                m_oAppObject.RemoteDataAccess.DeleteTouchTimePricing(null, null,m_iLicenseID);
                foreach (TouchTimePricing oPricing in m_lTouchTimesForSave)
                {
                    m_oAppObject.RemoteDataAccess.UpdateTouchTimePricing(oPricing,m_iLicenseID);
                }
            }
        }
        #endregion

        #region EventHandlers

        /// <summary>
        /// The wait cursor covers the remote load in Initialize, and the finally block restores it
        /// even if loading throws. Without an application object the form hides, reports the error
        /// and sets DialogResult to Cancel, which closes it when shown as a dialog.
        /// </summary>
        private void TouchTimePricing_Load(object sender, EventArgs e)
        {
            if (m_oAppObject != null)
            {
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    Initialize();
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                }
            }
            else
            {
                this.Hide();
                ZALDETIABox.Show(Strings.YouAreNotLicensedToAccessTouchTimeConfiguration, Strings.Error);
                this.DialogResult = DialogResult.Cancel;
                return;
            }
        }
        #region Add and Delete
        /// <summary>
        /// New rows get rate 0, the first configured type and crew size, and the configured
        /// defaults only when they are positive. Its type and crew size can match an existing row;
        /// ValidateData reports that on OK. The form is marked dirty even if the row is never
        /// edited.
        /// </summary>
        private void mnuAdd_Click(object sender, EventArgs e)
        {
            DataGridViewRow r = dgvPricing.Rows[dgvPricing.Rows.Add()];
            // A float rather than a currency string; ValidateData handles it through ToString,
            // which gives "0".
            r.Cells[colRate.Name].Value = 0f;
            if (colType.Items.Count > 0)
            {
                r.Cells[colType.Name].Value = colType.Items[0];
            }
            if (colCrewSize.Items.Count > 0)
            {
                r.Cells[colCrewSize.Name].Value = colCrewSize.Items[0];
            }
            if (m_oTTConfig.DefaultInterval > 0)
            {
                r.Cells[colInterval.Name].Value = m_oTTConfig.DefaultInterval;
            }
            if (m_oTTConfig.DefaultFactor > 0)
            {
                r.Cells[colMinCharge.Name].Value = m_oTTConfig.DefaultFactor;
            }
            if (m_oTTConfig.DefaultCutoff > 0)
            {
                r.Cells[colMinCutoff.Name].Value = m_oTTConfig.DefaultCutoff;
            }
            m_bPricingDirty = true;
        }

        /// <summary>
        /// MultiSelect is off, so at most one row is selected. The menu item is enabled only after
        /// a row-header click and is disabled again after each delete.
        /// </summary>
        private void mnuDelete_Click(object sender, EventArgs e)
        {
            if (dgvPricing.SelectedRows.Count > 0)
            {
                dgvPricing.Rows.Remove(dgvPricing.SelectedRows[0]);
                m_bPricingDirty = true;
            }
            mnuDelete.Enabled = false;
        }
        #endregion
        #region Grid event handlers

        /// <summary>
        /// Entering a cell disables Delete, which pairs with the row-header handler below so Delete
        /// works only right after a whole row is picked.
        /// </summary>
        private void dgvPricing_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            mnuDelete.Enabled = false;
        }

        private void dgvPricing_RowHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            mnuDelete.Enabled = true;
        }

        private void dgvPricing_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            m_sValueBeforeEdit = string.Empty;
            if (dgvPricing[e.ColumnIndex, e.RowIndex].Value != null)
            {
                m_sValueBeforeEdit = dgvPricing[e.ColumnIndex, e.RowIndex].Value.ToString();
            }
        }

        /// <summary>
        /// A changed value turns the cell red and marks the form dirty. A parseable rate is
        /// rewritten as currency, for example "12.5" as "$12.50" under en-US; an unparseable rate
        /// is left as typed for ValidateData to reject.
        /// </summary>
        private void dgvPricing_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            string sEndValue = string.Empty;
            if (dgvPricing[e.ColumnIndex, e.RowIndex].Value != null)
            {
                sEndValue = dgvPricing[e.ColumnIndex, e.RowIndex].Value.ToString();
            }

            if (string.Compare(m_sValueBeforeEdit, sEndValue) != 0)
            {
                dgvPricing[e.ColumnIndex, e.RowIndex].Style.BackColor = EDIT_COLOR;
                m_bPricingDirty = true;

                Single fActiveValue;
                if (e.ColumnIndex == dgvPricing.Columns.IndexOf(colRate) &&
                    Single.TryParse(sEndValue, NumberStyles.Currency, CultureInfo.CurrentCulture, out fActiveValue))
                {
                    dgvPricing[e.ColumnIndex, e.RowIndex].Value = fActiveValue.ToString("c");
                }
            }
        }

        #endregion

        /// <summary>
        /// Also reached by Enter, as btnOK is the AcceptButton. On failed validation it returns
        /// without setting DialogResult, so the dialog stays open for correction; otherwise it
        /// saves when dirty and closes with OK.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (m_bPricingDirty)
            {
                if (ValidateData())
                {
                    SaveData();
                }
                else
                {
                    return;
                }
            }
            DialogResult = DialogResult.OK;
        }



        #endregion

    }
}
