/*
 * Lets the user edit a list of installation charge ranges in a grid. Each row holds a lower bound,
 * an upper bound, a dealer price and a customer price. A caller first calls Initialize, which
 * stores the range list in InstallRanges and picks the title and price headers from the charge
 * type and price type. Initialize also records whether the ranges are material or labor and fills
 * one grid row per range. The toolbar adds blank rows and deletes the selected one, and the delete
 * button is enabled only while exactly one cell is selected. On Accept, InstallRanges is emptied
 * and rebuilt from the grid rows, so the grid is the only source of the result.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI.GeneralUIResources;
using System.Drawing;

namespace ZALDETIA.GeneralUI
{
    public partial class FormSetupInstallChargeRanges : Form
    {
        /// <summary>
        /// Help File Name
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// Help Topic
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Creating_Installation_Charges.htm";

        /// <summary>
        /// help provider variable
        /// </summary>
        private HelpProvider m_oHelpProvider = null;

        /// <summary>
        /// The reference to application object.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// Installation Range Type
        /// </summary>
        private InstallationRangeTypes m_eInstallRangeType;

        /// <summary>
        /// Sets up F1 help so it opens HELP_FILE_TOPIC inside HELP_FILE_NAME; the grid stays empty
        /// until Initialize runs.
        /// </summary>
        public FormSetupInstallChargeRanges()
        {
            InitializeComponent();
            m_oHelpProvider = new HelpProvider();
            this.HelpButton = true;
            m_oHelpProvider.HelpNamespace = HELP_FILE_NAME;
            m_oHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            m_oHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            m_oHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// hendle the form accept
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // The list is cleared before the rows are read, so ranges whose rows were deleted do
            // not survive and no range is added twice; every row, blank ones included, becomes one
            // range.
            InstallRanges.Clear();
            // build the list
            foreach (DataGridViewRow oRow in dgvRanges.Rows)
            {
                InstallationRange oRange = new ZALDETIA.CommonLibrary.InstallationRange();
                // Convert.ToDecimal turns an empty cell into 0 and throws FormatException on text
                // that is not a number. Prices are rounded to two places with the default
                // midpoint-to-even rule, so 2.345 gives 2.34 and 2.355 gives 2.36, while the
                // bounds below are kept unrounded.
                oRange.DealerPrice = Math.Round(Convert.ToDecimal(oRow.Cells[colDealerPrice.Index].Value), 2);
                oRange.CustomerPrice = Math.Round(Convert.ToDecimal(oRow.Cells[colCustomerPrice.Index].Value), 2);
                oRange.MinimumBound = Convert.ToDecimal(oRow.Cells[colMinValue.Index].Value);
                oRange.MaximumBound = Convert.ToDecimal(oRow.Cells[colMaxValue.Index].Value);
                // Every range gets the type chosen in Initialize, so that method must have run
                // before Accept.
                oRange.Type = m_eInstallRangeType;
                this.InstallRanges.Add(oRange);
            }
        }

        /// <summary>
        /// add a new blank row to the datagridview
        /// </summary>
        private void tsbAdd_Click(object sender, EventArgs e)
        {
            // The new row has no values; if it is left blank, Accept stores it with zero bounds
            // and zero prices.
            dgvRanges.Rows.Add();
        }

        /// <summary>
        /// delet the currently selected row from the datagridview.
        /// </summary>
        private void tsbDelete_Click(object sender, EventArgs e)
        {
            // Acts only when exactly one cell is selected, the same rule that enables the button
            // in dgvRanges_SelectionChanged, and removes that cell's whole row.
            if (dgvRanges.SelectedCells.Count == 1)
                dgvRanges.Rows.RemoveAt(dgvRanges.SelectedCells[0].RowIndex);
        }

        /// <summary>
        /// Event Handler for when the selected cells change
        /// </summary>
        private void dgvRanges_SelectionChanged(object sender, EventArgs e)
        {
            // toggle the state of the delete button
            if (dgvRanges.SelectedCells.Count == 1)
                tsbDelete.Enabled = true;
            else
                tsbDelete.Enabled = false;
        }

        #region --- API ---
        /// <summary>
        /// Initialize the form for use
        /// </summary>
        public void Initialize(
            clsApplicationObject appObject,
            InstallationRangeList rangeList,
            InstallationChargeTypes installChargeType,
            int installPriceType,
            bool useImerperialUnits,
            string chargeName)
        {
            // InstallRanges must be set here, before the grid is filled from it below; Accept
            // later clears and rebuilds whatever it holds.
            this.m_oAppObject = appObject;
            this.InstallRanges = rangeList;

            // set properties
            this.Icon = appObject.AppConfig.ApplicationIconActual;
            // Appends a space and the name to the label's designer text rather than replacing it.
            lblChargeName.Text += " "+chargeName;

            if (installChargeType == InstallationChargeTypes.Material)
            {
                // installPriceType is read as a material type here and as a labor type in the
                // branch below; a value matching no case leaves the designer title and column
                // headers as they are.
                switch ((InstallationMaterialTypes)installPriceType)
                {
                    case InstallationMaterialTypes.Linear:
                    case InstallationMaterialTypes.TieredLinear:
                    case InstallationMaterialTypes.PercentLinear:
                        this.Text = useImerperialUnits
                            ? Strings.MaterialLinearRangeImp
                            : Strings.MaterialLinearRangeMetric;
                        // Within this shared case only the percent variant relabels the two price
                        // columns as percentages; the linear and tiered linear types keep the
                        // price headers.
                        if ((InstallationMaterialTypes)installPriceType == InstallationMaterialTypes.PercentLinear)
                        {
                            colDealerPrice.HeaderText = Strings.DealerPercent;
                            colCustomerPrice.HeaderText = Strings.CustomerPercent;
                        }
                        break;
                    case InstallationMaterialTypes.Area:
                    case InstallationMaterialTypes.L3x3xT:
                    case InstallationMaterialTypes.PercentArea:
                        this.Text = useImerperialUnits
                            ? Strings.MaterialAreaRangeImp
                            : Strings.MaterialAreaRangeMetric;
                        if ((InstallationMaterialTypes)installPriceType == InstallationMaterialTypes.PercentArea)
                        {
                            colDealerPrice.HeaderText = Strings.DealerPercent;
                            colCustomerPrice.HeaderText = Strings.CustomerPercent;
                        }
                        break;
                }
                // If installChargeType is neither Material nor Labor, neither branch runs and
                // m_eInstallRangeType keeps its earlier value, which every range built in Accept
                // then carries.
                m_eInstallRangeType = InstallationRangeTypes.Material;
            }
            else if (installChargeType == InstallationChargeTypes.Labor)
            {
                switch ((InstallationLaborTypes)installPriceType)
                {
                    case InstallationLaborTypes.Linear:
                    case InstallationLaborTypes.TieredLinear:
                    case InstallationLaborTypes.PercentLinear:
                        this.Text = useImerperialUnits
                            ? Strings.LaborLinearRangeImp
                            : Strings.LaborLinearRangeMetric;
                        if ((InstallationLaborTypes)installPriceType == InstallationLaborTypes.PercentLinear)
                        {
                            colDealerPrice.HeaderText = Strings.DealerPercent;
                            colCustomerPrice.HeaderText = Strings.CustomerPercent;
                        }
                        break;
                    case InstallationLaborTypes.Area:
                    case InstallationLaborTypes.L3x3xT:
                    case InstallationLaborTypes.PercentArea:
                        this.Text = useImerperialUnits
                            ? Strings.LaborAreaRangeImp
                            : Strings.LaborAreaRangeMetric;

                        if ((InstallationLaborTypes)installPriceType == InstallationLaborTypes.PercentArea)
                        {
                            colDealerPrice.HeaderText = Strings.DealerPercent;
                            colCustomerPrice.HeaderText = Strings.CustomerPercent;
                        }
                        break;
                }
                m_eInstallRangeType = InstallationRangeTypes.Labor;
            }


            // populate grid
            foreach (InstallationRange oRange in this.InstallRanges)
            {
                // Rows.Add returns the new row's index, which is used to fetch the row. Prices are
                // shown rounded to two places, matching how Accept stores them, so a stored 10.456
                // appears as 10.46. If the dealer price column is hidden afterwards for per-line
                // charging, its cells still hold these values and Accept still reads them.
                DataGridViewRow oRow = dgvRanges.Rows[dgvRanges.Rows.Add()];
                oRow.Cells[colDealerPrice.Index].Value = Math.Round(oRange.DealerPrice, 2);
                oRow.Cells[colCustomerPrice.Index].Value = Math.Round(oRange.CustomerPrice, 2);
                oRow.Cells[colMinValue.Index].Value = oRange.MinimumBound;
                oRow.Cells[colMaxValue.Index].Value = oRange.MaximumBound;
            }

            // hide controls if per line is active
            if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.PerLine)
                colDealerPrice.Visible = false;
        }


        /// <summary>
        /// get the ranges
        /// </summary>
        public InstallationRangeList InstallRanges { get; private set; }
        #endregion
    }
}
