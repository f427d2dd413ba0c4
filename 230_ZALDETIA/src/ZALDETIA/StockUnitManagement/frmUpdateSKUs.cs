/*
 * Lets the user pick one of three jobs for a list of stock units or for a single stock unit: save
 * selected values under a chosen version, compare saved values with a chosen version, or compare
 * two chosen versions. Each constructor does the same setup and fills one of two target fields,
 * and that field later decides which run-form constructor is called. LoadPKVersions fills both
 * version lists. btnRun_Click turns the radio buttons, check boxes, date pickers and lists into
 * arguments and opens a modal run form. OnOptionChange keeps the visible group boxes in line with
 * the chosen radio button.
 */
#region

using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitDataAccess;

#endregion

namespace ZALDETIA.StockUnitManagement
{
    public partial class frmUpdateSKUs : Form
    {
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// HELP_FILE_NAME is the help file used as the HelpNamespace, and HELP_FILE_TOPIC is the
        /// path inside it that is opened as a topic.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/SKU_Configurator/Options_for_Updating_SKUs_Form.htm";
        /// <summary>
        /// Each constructor sets one of these two targets and sets the other to null; btnRun_Click
        /// tests m_lStockUnitsToUpdate for null to pick which one to pass on.
        /// </summary>
        private List<StockUnitIDAndNumber> m_lStockUnitsToUpdate;
        private StockUnit m_oSingleStockUnitToUpdate;
        private SKURemoteDataAccessSQL m_oSKURDASQL;
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// This is the constructor for many stock units. InitializeComponent must run first because
        /// every later line uses controls created by the designer.
        /// </summary>
        public frmUpdateSKUs(List<StockUnitIDAndNumber> LSU, SKURemoteDataAccessSQL SKURDASQL, clsApplicationObject AppObject)
        {
            InitializeComponent();

            // Add a HelpProvider Component Programmatically
            hpHelpProvider = new HelpProvider();

            // The title-bar help button only appears because the designer turns off MaximizeBox
            // and MinimizeBox.
            this.HelpButton = true;

            // Set the help file name using the HelpNamespace property.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // Make help available for this form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            // With HelpNavigator.Topic, the keyword set above is opened as a topic path inside the
            // help file, not looked up in the index.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_lStockUnitsToUpdate = LSU;
            m_oSingleStockUnitToUpdate = null;
            m_oSKURDASQL = SKURDASQL;
            m_oAppObject = AppObject;
            dtpEffectiveDate.Value = DateTime.Today;
            dtpEffectiveDate2.Value = DateTime.Today;
            // The caption and the check box text from resources act as format strings: any {0} is
            // replaced by the configured system name. Text with no placeholder comes back
            // unchanged.
            Text = string.Format(Text, m_oAppObject.AppConfig.SystemNameSKU.ToTitleCase());
            chkCompareOverridePricing.Text = string.Format(chkCompareOverridePricing.Text, m_oAppObject.AppConfig.SystemNameStockUnit);
            // This must come after m_oAppObject is assigned, because LoadPKVersions reads
            // LocalDataAccess from it.
            LoadPKVersions();
        }

        /// <summary>
        /// This is the constructor for a single stock unit. Its setup matches the list constructor
        /// apart from which target field is filled.
        /// </summary>
        public frmUpdateSKUs(StockUnit oSU, SKURemoteDataAccessSQL SKURDASQL, clsApplicationObject AppObject)
        {
            InitializeComponent();

            // Add a HelpProvider Component Programmatically
            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;

            // Set the help file name using the HelpNamespace property.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // Make help available for this form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_lStockUnitsToUpdate = null;
            m_oSingleStockUnitToUpdate = oSU;
            m_oSKURDASQL = SKURDASQL;
            m_oAppObject = AppObject;
            dtpEffectiveDate.Value = DateTime.Today;
            dtpEffectiveDate2.Value = DateTime.Today;
            Text = string.Format(Text, m_oAppObject.AppConfig.SystemNameSKU.ToTitleCase());
            chkCompareOverridePricing.Text = string.Format(chkCompareOverridePricing.Text, m_oAppObject.AppConfig.SystemNameStockUnit);
            LoadPKVersions();
        }

        /// <summary>
        /// Both version lists get the same PKVersion values in the same order, so index 0 means the
        /// same version in each list.
        /// </summary>
        private void LoadPKVersions()
        {
            // First gets the stock unit configurator's ID, then reads its versions from the first
            // table of the returned set, passing the three flags through as they are.
            Guid guidConfigurator = m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.StockUnitConfigurator);

            foreach (DataRow dtR in
                     m_oAppObject.LocalDataAccess.GetConfiguratorVersions(guidConfigurator, true, false, false).Tables[0].Rows)
            {
                // The cast throws InvalidCastException if a PKVersion cell is DBNull or not an
                // Int32, and the form is then never shown.
                cboPKVersion.Items.Add((Int32)dtR["PKVersion"]);
                cboPKVersion2.Items.Add((Int32)dtR["PKVersion"]);
            }
            // If no version rows are returned, both lists stay empty with nothing selected.
            if (cboPKVersion.Items.Count > 0)
            {
                // btnRun_Click does nothing until both lists have a selected item, and only this
                // line provides one.
                cboPKVersion.SelectedIndex = 0;
                cboPKVersion2.SelectedIndex = 0;
            }
        }

        private void btnRun_Click(Object sender, EventArgs e)
        {
            // Both lists are checked, even for the two jobs that read only the first list.
            if (cboPKVersion.SelectedItem == null || cboPKVersion2.SelectedItem == null)
            {
                return;
            }
            // The three radio buttons share one container, so only one can be checked; the final
            // else branch is the two-version compare.
            if (optUpdateSavedValues.Checked)
            {
                // Run Update

                if (chkSaveStandardDescriptions.Checked || chkSaveUnitConfigurationXML.Checked || chkSaveHashCodes.Checked || chkSaveStandardPrices.Checked)
                {
                    frmRunStockUnitUpgrade frmRSU;
                    if (m_lStockUnitsToUpdate != null)
                    {
                        frmRSU =
                            new frmRunStockUnitUpgrade(m_lStockUnitsToUpdate, (Int32)cboPKVersion.SelectedItem,
                                                       chkSaveStandardDescriptions.Checked,
                                                       chkSaveUnitConfigurationXML.Checked, chkSaveStandardPrices.Checked, chkSaveHashCodes.Checked, m_oSKURDASQL, m_oAppObject, dtpEffectiveDate.Value);
                    }
                    else
                    {
                        frmRSU = new frmRunStockUnitUpgrade(m_oSingleStockUnitToUpdate, (Int32)cboPKVersion.SelectedItem,
                                                            chkSaveStandardDescriptions.Checked,
                                                            chkSaveUnitConfigurationXML.Checked, chkSaveStandardPrices.Checked, chkSaveHashCodes.Checked, m_oSKURDASQL, m_oAppObject, dtpEffectiveDate.Value);
                    }
                    // ShowDialog is modal, so this form waits until the run form closes and can
                    // then start another run.
                    frmRSU.Icon = this.Icon;
                    frmRSU.ShowDialog(this);
                }
                else
                {
                    MessageBox.Show(StockUnitManagementResource.Strings.PleaseSelectAtLeastOneItemToUpdate,
                                    StockUnitManagementResource.Strings.NoItemsSelected, MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning);
                }
            }
            else if (optCompareSaved.Checked)
            {
                // Run Compare
                StockUnitCompareOptions opt = new StockUnitCompareOptions();
                opt.CompareHashCodes = chkCompareHashCodes.Checked;
                opt.CompareOverridePricing = chkCompareOverridePricing.Checked;
                opt.CompareStandardDescriptions = chkCompareStandardDescriptions.Checked;
                opt.CompareStandardPricing = chkCompareStandardPrices.Checked;
                opt.CompareUnitConfiguration = chkCompareUnitConfig.Checked;
                // With CompareTwoVersions false, only PKVersion and EffectiveDate are set.
                // EffectiveDate2 and PKVersion2 keep whatever values the options object starts
                // with.
                opt.CompareTwoVersions = false;
                opt.EffectiveDate = dtpEffectiveDate.Value;
                opt.PKVersion = (Int32)cboPKVersion.SelectedItem;

                frmRunStockUnitCompare frmRSUC;

                if (m_lStockUnitsToUpdate != null)
                {
                    frmRSUC = new frmRunStockUnitCompare(m_lStockUnitsToUpdate, opt, m_oSKURDASQL, m_oAppObject);
                }
                else
                {
                    frmRSUC = new frmRunStockUnitCompare(m_oSingleStockUnitToUpdate, opt, m_oSKURDASQL, m_oAppObject);
                }

                frmRSUC.Icon = this.Icon;
                frmRSUC.ShowDialog(this);
            }
            else
            {
                // Run Compare
                StockUnitCompareOptions opt = new StockUnitCompareOptions();
                opt.CompareHashCodes = chkCompareHashCodes.Checked;
                opt.CompareOverridePricing = chkCompareOverridePricing.Checked;
                opt.CompareStandardDescriptions = chkCompareStandardDescriptions.Checked;
                opt.CompareStandardPricing = chkCompareStandardPrices.Checked;
                opt.CompareUnitConfiguration = chkCompareUnitConfig.Checked;
                opt.CompareTwoVersions = true;
                // The first picker and list give the first version and date; the second group,
                // shown only for this job, gives the other.
                opt.EffectiveDate = dtpEffectiveDate.Value;
                opt.PKVersion = (Int32)cboPKVersion.SelectedItem;
                opt.EffectiveDate2 = dtpEffectiveDate2.Value;
                opt.PKVersion2 = (Int32)cboPKVersion2.SelectedItem;

                frmRunStockUnitCompare frmRSUC;

                if (m_lStockUnitsToUpdate != null)
                {
                    frmRSUC = new frmRunStockUnitCompare(m_lStockUnitsToUpdate, opt, m_oSKURDASQL, m_oAppObject);
                }
                else
                {
                    frmRSUC = new frmRunStockUnitCompare(m_oSingleStockUnitToUpdate, opt, m_oSKURDASQL, m_oAppObject);
                }

                frmRSUC.Icon = this.Icon;
                frmRSUC.ShowDialog(this);
            }
        }

        /// <summary>
        /// btnClose is also the form's CancelButton, so pressing Escape runs this handler as well.
        /// </summary>
        private void btnClose_Click(Object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// CheckedChanged fires on the button losing its check and on the one gaining it, so one
        /// switch calls OnOptionChange twice. That does no harm, because it only reads the current
        /// state.
        /// </summary>
        private void optCompareSaved_CheckedChanged(Object sender, EventArgs e)
        {
            OnOptionChange();
        }

        private void optUpdateSavedValues_CheckedChanged(Object sender, EventArgs e)
        {
            OnOptionChange();
        }


        private void optCompareTwoVersions_CheckedChanged(Object sender, EventArgs e)
        {
            OnOptionChange();
        }

        /// <summary>
        /// For example, choosing compare-two-versions shows the compare group and the second
        /// version group and hides the update group. Choosing compare-saved hides the second
        /// version group again.
        /// </summary>
        private void OnOptionChange()
        {
            gbCompareOptions.Visible = !optUpdateSavedValues.Checked;
            gbUpdateOptions.Visible = optUpdateSavedValues.Checked;
            gbPKAndPricingVersion2.Visible = optCompareTwoVersions.Checked;
        }
    }
}
