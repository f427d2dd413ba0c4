/*
 * Hosts five tabbed editors that all work on one shared DataSet. That DataSet holds the TrackPoint
 * schema and data sources, with any pending edits from a temporary XML DiffGram file laid over it.
 * The constructor sets up help and then calls InitData, which loads the DataSet, replays the file
 * and hands the same instance to every tab control. Saving writes only the changed rows back to
 * the file. Exporting first commits and validates each tab in a fixed order, stops at the first
 * failure and shows that tab, and only when every tab passes calls SaveTrackPoint and then
 * SaveFile. Closing with pending changes offers to save, to discard or to stay open.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.SchedulerNET;
using ZALDETIA.Errorhandler;

namespace TrackPointMaintenance
{
    public partial class FormMaintenanceMain : Form
    {
        const string HELP_FILE_NAME = "CalnoVio.chm";
        /// <summary>
        /// Topic path inside the help file, set as the form's help keyword with HelpNavigator.Topic
        /// so help for this form opens that page.
        /// </summary>
        const string HELP_FILE_TOPIC = @"CalnoVio/Inventory_Manager/TrackPoint_Mass_Maintenance.htm";

        /// <summary>
        /// Full path of the temporary DiffGram file, built in InitData; it stays empty if InitData
        /// fails before the path is assembled.
        /// </summary>
        private string m_sXMLFilePath = "";
        private HelpProvider hpHelpProvider;
        private SchedulerConfiguration m_oConfig;
        /// <summary>
        /// The single DataSet passed by reference to every tab control, so an edit in any tab
        /// counts in HasChanges here.
        /// </summary>
        private DataSet m_dsTrackPoint;
        private TrackPointMaintenanceDataAccess m_oDataAccess;

        public FormMaintenanceMain(SchedulerConfiguration oConfig, System.Drawing.Icon AppIcon, 
                                    bool UserHasParadigmPlusPartsAccess)
        {
            // Must come first, because InitData calls Initialize on the tab controls created here.
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oConfig = oConfig;
            this.Icon = AppIcon;
            InitData(AppIcon, UserHasParadigmPlusPartsAccess);
        }

        private void InitData(System.Drawing.Icon AppIcon, bool UserHasParadigmPlusPartsAccess)
        {
            // Built outside the try, so a failure here leaves the constructor as an exception
            // instead of being shown in the error dialog.
            m_oDataAccess = new TrackPointMaintenanceDataAccess(m_oConfig, UserHasParadigmPlusPartsAccess);

            try
            {
                // An empty configured location falls back to the process working directory.
                if (m_oConfig.TrackPointMassMaintenanceFileLocation.Length > 0)
                    m_sXMLFilePath = m_oConfig.TrackPointMassMaintenanceFileLocation;
                else
                    m_sXMLFilePath = Environment.CurrentDirectory;

                // The file name is appended with no separator added, so either the location or the
                // constant must supply one.
                m_sXMLFilePath = m_sXMLFilePath + SharedConstants.XML_FILE_NAME;

                // The schema and data sources are loaded first so that the DiffGram has tables and
                // rows to merge into.
                m_dsTrackPoint = m_oDataAccess.GetTrackPointSchemaAndDataSources();

                // A DiffGram read restores original and current values along with row states, so
                // reloaded edits count again in HasChanges and can be saved or exported.
                if (System.IO.File.Exists(m_sXMLFilePath))
                    m_dsTrackPoint.ReadXml(m_sXMLFilePath, XmlReadMode.DiffGram);

                // Every control receives the same DataSet; only some of them also get the data
                // access object, the icon or the configuration.
                itemMastersControl1.Initialize(m_dsTrackPoint, m_oDataAccess, AppIcon);
                parentBranchesControl1.Initialize(m_dsTrackPoint, m_oConfig);
                branchesControl1.Initialize(m_dsTrackPoint);
                vendorControl1.Initialize(m_dsTrackPoint, m_oDataAccess);
                itemGroupsControl1.Initialize(m_dsTrackPoint, m_oDataAccess);

                // Hooked only after all the controls are initialized, so a request from the
                // locations tab reaches an item masters control that already has its data.
                branchesControl1.AddItemLocations += new AddItemLocationsHandler(branchesControl1_AddItemLocations);
            }
            catch (Exception ex)
            {
                // Any load failure is shown in a dialog and the form still opens, possibly with no
                // DataSet, which is why FormClosing checks for null.
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
        }

        private void SaveFile()
        {
            // The old file is removed up front, and the write below happens only when there are
            // changes, so with nothing pending the temporary file simply disappears.
            if (System.IO.File.Exists(m_sXMLFilePath))
                System.IO.File.Delete(m_sXMLFilePath);

            // Each tab pushes its in-progress grid edit into the DataSet before HasChanges is
            // checked; otherwise the cell being edited would be missed.
            itemMastersControl1.CommitCurrentChanges();
            branchesControl1.CommitCurrentChanges();
            parentBranchesControl1.CommitCurrentChanges();
            vendorControl1.CommitCurrentChanges();
            itemGroupsControl1.CommitCurrentChanges();

            if (m_dsTrackPoint.HasChanges())
            {
                this.Cursor = Cursors.WaitCursor;

                System.IO.FileStream oFileStream = null;
                // The file was just deleted, so this creates an empty file that WriteXml then
                // fills.
                if (!System.IO.File.Exists(m_sXMLFilePath))
                {
                    oFileStream = System.IO.File.Create(m_sXMLFilePath);
                    oFileStream.Flush();
                    oFileStream.Close();
                }

                // GetChanges keeps only added, modified and deleted rows, and the DiffGram format
                // keeps both their original and current values, so InitData can replay them over
                // freshly loaded data.
                m_dsTrackPoint.GetChanges().WriteXml(m_sXMLFilePath, XmlWriteMode.DiffGram);
                MessageBox.Show("Changes (rows highlighted in blue) saved to the temporary file.", "TrackPoint Maintenance");

                this.Cursor = Cursors.Default;
            }
        }

        private void ExportData()
        {
            this.Cursor = Cursors.WaitCursor;

            bool bIsValid = true;

            // Each validator runs only if the one before it passed, in tab order: item masters,
            // branches, locations, vendors, item groups. The user is therefore sent to the first
            // failing tab only.
            bIsValid = ValidateItemMasters();
            if (bIsValid)
            {
                bIsValid = ValidateParentBranches();
                if (bIsValid)
                {
                    bIsValid = ValidateBranches();
                    if (bIsValid)
                    {
                        bIsValid = ValidateVendors();
                        if (bIsValid)
                        {
                            bIsValid = ValidateItemGroups();
                            if (bIsValid)
                            {
                                // Reached only when all five tabs pass. SaveFile then rewrites or
                                // removes the temporary file, depending on which changes remain in
                                // the DataSet after this call.
                                m_oDataAccess.SaveTrackPoint(m_dsTrackPoint);

                                SaveFile();
                            }
                        }
                    }
                }
            }

            // The default cursor comes back whether validation passed or failed.
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// The control fills each ref string with the codes that fail one kind of check, and only
        /// the non-empty strings add a paragraph. For example, if only the units-of-measure check
        /// fails, the message is the lead sentence plus that one paragraph.
        /// </summary>
        private bool ValidateItemMasters()
        {
            bool bIsValid = true;

            string sMissingItemLocationMessage = "";
            string sInvalidItemLocationMessage = "";
            string sInvalidVendorPartMessage = "";
            string sInvalidUOMMessage = "";
            string sInvalidStandardCostMessage = "";
            string sCustomMessage = string.Empty;

            // Commits the open edit so that ValidateData sees what is on screen.
            itemMastersControl1.CommitCurrentChanges();

            if (!itemMastersControl1.ValidateData(ref sMissingItemLocationMessage, ref sInvalidItemLocationMessage, 
                                                    ref sInvalidVendorPartMessage, ref sInvalidUOMMessage, 
                                                    ref sInvalidStandardCostMessage, ref sCustomMessage))
            {
                string sMessage = "The ItemMasters control has invalid data that needs to be fixed before " 
                                                            + "it can be exported to the database.";

                if (!string.IsNullOrEmpty(sMissingItemLocationMessage))
                    sMessage += "\r\n\r\nThe following codes require an item location: " + sMissingItemLocationMessage;

                if (!string.IsNullOrEmpty(sInvalidItemLocationMessage))
                    sMessage += "\r\n\r\nThe following codes have errors in their item location records: " 
                                                            + sInvalidItemLocationMessage;

                if (!string.IsNullOrEmpty(sInvalidVendorPartMessage))
                    sMessage += "\r\n\r\nThe following codes have errors in their vendor part records: " 
                                                            + sInvalidVendorPartMessage;

                if (!string.IsNullOrEmpty(sInvalidUOMMessage))
                    sMessage += "\r\n\r\nThe following codes have errors in their units of measure records: " 
                                                            + sInvalidUOMMessage;

                if (!string.IsNullOrEmpty(sInvalidStandardCostMessage))
                    sMessage += "\r\n\r\nThe following codes have errors in their standard costing records: " 
                                                            + sInvalidStandardCostMessage;

                if (!string.IsNullOrEmpty(sCustomMessage))
                    sMessage += "\r\n\r\nThe following codes have errors in their " 
                                                        + SharedConstants.PARADIGMPLUS_PARTS_TAB_NAME 
                                                        + " records: " + sCustomMessage;


                bIsValid = false;

                MessageBox.Show(sMessage, SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                // Switches to the failing tab and focuses its control so the user can correct the
                // data there.
                tabMain.SelectTab(tpItemMasters);
                itemMastersControl1.Focus();
            }
            return bIsValid;
        }

        /// <summary>
        /// Validates the tab captioned "Branches", following the same commit, validate, then
        /// report-and-focus pattern.
        /// </summary>
        private bool ValidateParentBranches()
        {
            bool bIsValid = true;

            parentBranchesControl1.CommitCurrentChanges();

            if (!parentBranchesControl1.ValidateData())
            {
                string sMessage = "The Branches control has invalid data that needs to be fixed before " 
                                                    + "it can be exported to the database.";

                bIsValid = false;

                MessageBox.Show(sMessage, SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                tabMain.SelectTab(tpParentBranches);
                parentBranchesControl1.Focus();
            }

            return bIsValid;
        }

        /// <summary>
        /// Validates the tab captioned "Locations" in the same way.
        /// </summary>
        private bool ValidateBranches()
        {
            bool bIsValid = true;

            branchesControl1.CommitCurrentChanges();

            if (!branchesControl1.ValidateData())
            {
                string sMessage = "The Location control has invalid data that needs to be fixed before " 
                                                    + "it can be exported to the database.";

                bIsValid = false;

                MessageBox.Show(sMessage, SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                tabMain.SelectTab(tpBranches);
                branchesControl1.Focus();
            }
            return bIsValid;
        }

        private bool ValidateVendors()
        {

            bool bIsValid = true;

            vendorControl1.CommitCurrentChanges();

            if (!vendorControl1.ValidateData())
            {
                string sMessage = "The Vendor control has invalid data that needs to be fixed before " 
                                                    + "it can be exported to the database.";

                bIsValid = false;

                MessageBox.Show(sMessage, SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                tabMain.SelectTab(tpVendors);
                vendorControl1.Focus();
            }

            return bIsValid;
        }

        private bool ValidateItemGroups()
        {
            bool bIsValid = true;

            itemGroupsControl1.CommitCurrentChanges();

            if (!itemGroupsControl1.ValidateData())
            {
                string sMessage = "The ItemGroups control has invalid data that needs to be fixed before " 
                                                    + "it can be exported to the database.";

                bIsValid = false;

                MessageBox.Show(sMessage, SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.OK);
                tabMain.SelectTab(tpItemGroups);
                itemGroupsControl1.Focus();
            }
            return bIsValid;
        }

        private void FormMaintenanceMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The null check covers a failed InitData. Yes saves to the temporary file and closes,
            // No closes and discards the edits, and Cancel keeps the form open.
            if (m_dsTrackPoint != null && m_dsTrackPoint.HasChanges())
            {
                DialogResult oDialogResult = MessageBox.Show(
                                                    "There are changes that have not been saved. Would you " 
                                                    + "like to save before closing?", 
                                                    SharedConstants.MESSAGE_BOX_TITLE, MessageBoxButtons.YesNoCancel);
                if (oDialogResult == DialogResult.Yes)
                    SaveFile();
                else if (oDialogResult == DialogResult.Cancel)
                    e.Cancel = true;
            }
        }

        /// <summary>
        /// The Ctrl+S menu item and the toolbar button both end in SaveFile; the two export entries
        /// below both end in ExportData.
        /// </summary>
        private void tsmnuSaveToFile_Click(object sender, EventArgs e)
        {
            SaveFile();
        }

        private void tsmnuExport_Click(object sender, EventArgs e)
        {
            ExportData();
        }

        private void tsbtnSave_Click(object sender, EventArgs e)
        {
            SaveFile();
        }

        private void tsbtnExport_Click(object sender, EventArgs e)
        {
            ExportData();
        }

        /// <summary>
        /// Raised by the locations tab. Its branch IDs go to the item masters control, which adds
        /// location rows for the selected item masters; a null or empty list does nothing.
        /// </summary>
        void branchesControl1_AddItemLocations(object sender, AddItemLocationsEventArgs e)
        {
            if (e.BranchIDs != null && e.BranchIDs.Count > 0)
            {
                itemMastersControl1.AddNewItemLocationsToSelectedItemMasters(e.BranchIDs);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (branchesControl1 != null)
            {
                // Removing the handler drops the branches control's reference to this form; a new
                // delegate of the same target and method matches the one added in InitData.
                branchesControl1.AddItemLocations -= new AddItemLocationsHandler(branchesControl1_AddItemLocations);
            }

            if (disposing && (components != null))
            {
                components.Dispose();
            }

            // The data access object is disposed whatever the value of the disposing flag.
            if (m_oDataAccess != null)
                m_oDataAccess.Dispose();

            base.Dispose(disposing);
        }
    }
}
