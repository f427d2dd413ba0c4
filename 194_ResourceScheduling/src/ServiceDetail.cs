/*
 * Dialog form that shows one scheduled service's quote. It has a tree of the quote's line items
 * grouped by service type, a details area for the selected line, lower tabs for touch times,
 * installation charges, install appointments, held items and line notes, and top tabs for related
 * service history and quote notes. The constructor loads each quote-wide table once, and
 * tvLineItems_AfterSelect narrows every lower grid to one line by changing its
 * DefaultView.RowFilter. Edits stay in memory in the quote's LineItemInformation objects, the
 * touch-time table, the additional-charges table and the appointment objects. They are written
 * through IResourceSchedulingDataAccess only when Accept passes its checks. The LastSelected
 * setter and CommitDescription carry the edited description back into the quote lines before the
 * selection moves or the save runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Xml;
using System.Text;
using System.ComponentModel;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using WeltaRia;

namespace ResourceScheduling
{
    public class ServiceDetail : System.Windows.Forms.Form
    {
        #region Helpfile
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        /// <summary>
        /// The constructor gives these two values to the HelpProvider, and the form's help button
        /// opens this topic with HelpNavigator.Topic.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion Helpfile

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TabControl tcTabContainer;
        private System.Windows.Forms.TabPage tpDetails;
        private System.Windows.Forms.TabPage tpRelatedService;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.TreeView tvLineItems;
        private System.Windows.Forms.DataGridView dgvRelatedService;
        private System.Windows.Forms.SplitContainer splitContainer3;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.RichTextBox tbDescription;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.DateTimePicker dtpShipDate;
        private System.Windows.Forms.TabControl tcLower;
        private System.Windows.Forms.TabPage tpTouchTimes;
        private System.Windows.Forms.TabPage tpInstallationCharges;
        private System.Windows.Forms.DataGridView dgvInstallationCharges;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private DataGridViewTextBoxColumn chLineItemID;
        private DataGridViewTextBoxColumn chCharge;
        private DataGridViewTextBoxColumn chCategoryName;
        private DataGridViewTextBoxColumn chQuantity;
        private SplitContainer splitPnlDetails;
        private GroupBox gbxProductCode;
        private TabPage tpInstallation;
        private TextBox txtPlannedOpenings;
        private Label label2;
        private Label label4;
        private TextBox txtActualOpenings;
        private TextBox txtPlannedInstallCharge;
        private Label label3;
        private Label label5;
        private TextBox txtPlannedInstaller;
        private TextBox txtActualInstallCharge;
        private Label label6;
        private ComboBox cboActualInstaller;
        private Label label7;
        private GroupBox groupBox3;
        private DataGridView dgvAdditionalCharges;
        private Label label8;
        private TextBox txtInstallationComments;
        private ComboBox cboAppointment;
        private Label label9;
        private DataGridViewColumn m_oColProblem;
        private DataGridViewColumn m_oColService;
        private DataGridViewColumn m_oColComponent;
        private ToolStrip toolStrip2;
        private ToolStripButton tsbAdd;
        private ToolStripButton tsbDelete;
        private DataGridViewTextBoxColumn Amount;
        private DataGridViewTextBoxColumn Description;
        private DataGridViewTextBoxColumn LineItemAdditionalChargeID;
        private DataGridViewTextBoxColumn QuoteID;
        private DataGridViewTextBoxColumn AppointmentID;
        private DataGridViewTextBoxColumn LineItemID;
        private ToolStripContainer toolStripContainer1;
        private TabPage tpHeldItems;
        private DataGridView dgvHeldItems;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn12;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn13;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn14;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn15;
        private DataGridViewTextBoxColumn columnHeldItemsLineNumber;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private DataGridViewTextBoxColumn columnTiedToRetention;
        private DataGridViewTextBoxColumn columnHeldItemsStatus;
        private TabPage tpQuoteNotes;
        private NotesControl ctrlQuoteNotes;
        private SplitContainer splitPnlMoreDetails;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
        private RichTextBox tbProductCode;
        private DataGridView dgvTouchTimes;
        private Panel panel1;
        private Panel panel2;
        private Panel panel4;
        private Label lblTotalTime;
        private TextBox txtTotalTime;
        private Panel panel3;
        private Label lblRemainingTime;
        private TextBox txtRemainingTime;
        private CheckBox chkCompleteAll;
        private TableLayoutPanel tableLayoutPanel1;
        private GroupBox gbxWeight;
        private GroupBox gbxLineQty;
        private TextBox txtLineQty;
        private GroupBox gbxMfgStatus;
        private TextBox txtProductWeight;
        private TextBox txtMfgStatus;
        private TabPage tpLineNotes;
        private RichTextBox rhLineNotes;

        /// <summary>
        /// The line whose details are on screen, or null while the quote root or a group node is
        /// selected. It is assigned only through the LastSelected setter, but DefaultValuesNeeded
        /// and CommitDescription read the field directly.
        /// </summary>
        private ResourceSchedulingClassLibrary.LineItemInformation m_oLastSelected;
        private ResourceSchedulingClassLibrary.LineItemInformation LastSelected
        {
            get
            {
                return m_oLastSelected;
            }
            set
            {
                // This must run before m_oLastSelected is replaced: CommitDescription still sees
                // the previous line here, so the text typed for that line is stored on it instead
                // of on the newly selected one.
                CommitDescription();

                bool bReadOnly = false;
                bool bAllowAdd = false;
                // For an Install, Project or Service line both flags become true. Any other type,
                // a null ServiceType or a null value leaves both false.
                if (value != null && value.ServiceType != null && (value.ServiceType == AppointmentType.Install || value.ServiceType == AppointmentType.Project || value.ServiceType == AppointmentType.Service))
                {
                    bReadOnly = true;
                    bAllowAdd = bReadOnly;
                }
                // Setting bReadOnly to true makes the description editable, with a white
                // background and black text. Every other line, and no selection, gets a read-only
                // box in light gray with dark gray text, the same look the constructor sets at
                // startup.
                tbDescription.ReadOnly = !bReadOnly;
                tbDescription.BackColor = bReadOnly ? Color.White : Color.FromArgb(245, 245, 245);
                tbDescription.ForeColor = bReadOnly ? Color.Black : Color.FromArgb(64, 64, 64);

                // The product code box is locked separately, by the line's ProductCodeLocked flag,
                // and not by its service type.
                bool bProductCodeReadOnly = (value != null && value.ProductCodeLocked == true);
                tbProductCode.ReadOnly = bProductCodeReadOnly;
                tbProductCode.BackColor = !bProductCodeReadOnly ? Color.White : Color.FromArgb(245, 245, 245);
                tbProductCode.ForeColor = !bProductCodeReadOnly ? Color.Black : Color.FromArgb(64, 64, 64);

                if (m_oConfig.ShowTouchTimes)
                {
                    // The touch-time grid accepts edits and new rows only for the line types that
                    // allow adding. Every other line gets a read-only grid, matching the locked
                    // state the constructor leaves it in.
                    dgvTouchTimes.ReadOnly = !bAllowAdd;
                    // The two computed columns are set read-only again here so that, whatever the
                    // grid-level flag, users cannot type into values that CellPainting
                    // recalculates.
                    dgvTouchTimes.Columns["TouchTime"].ReadOnly = true;
                    dgvTouchTimes.Columns["TotalTimeDisplay"].ReadOnly = true;

                    dgvTouchTimes.AllowUserToAddRows = bAllowAdd;

                    //Set the flat style for combo box columns to prevent the user from removing the edit control border while the cell is in edit mode.
                    foreach (DataGridViewColumn column in dgvTouchTimes.Columns)
                    {
                        // The test matches DataGridViewComboBoxColumn and any column derived from
                        // it, so combo columns built by helpers are styled along with plain ones.
                        if (column.GetType() == typeof(DataGridViewComboBoxColumn) || column.GetType().IsSubclassOf(typeof(DataGridViewComboBoxColumn)))
                        {
                            ((DataGridViewComboBoxColumn)column).FlatStyle = bAllowAdd ? FlatStyle.Standard : FlatStyle.Flat;
                        }
                    }
                }

                m_oLastSelected = value;
            }
        }

        /// <summary>
        /// Once set, this keeps the "no longer valid" message in dgvTouchTimes_DataError from being
        /// shown again for the rest of the form's life. The row error text is still set each time.
        /// </summary>
        private bool m_bInvalidSelectionMessageDisplayed = false;

        private ResourceSchedulingClassLibrary.ServiceInformation m_oService;

        /// <summary>
        /// Holds every touch-time row for the quote and is the grid's data source. Selecting a line
        /// only changes its RowFilter, so rows for all lines stay in the table and Accept saves the
        /// whole table in one call.
        /// </summary>
        private System.Data.DataTable dtLineItemTouchTimes = new System.Data.DataTable();
        /// <summary>
        /// Lookup data with tables named TouchTimeComponents, TouchTimeProblems, TouchTimeServices
        /// and TouchTimeRelationships. The last has a relation named fk_TouchTimeID whose parent
        /// row carries the Time used in CellPainting.
        /// </summary>
        private System.Data.DataSet dsTouchTimeInfo = new System.Data.DataSet();
        /// <summary>
        /// Empty until the Related Service tab is selected. tcTabContainer_Selected then fills it
        /// again on each visit.
        /// </summary>
        private System.Data.DataTable dtHistoricaData = new System.Data.DataTable();
        /// <summary>
        /// Loaded only when installation charges are shown. RefreshTreeView also reads it to decide
        /// which install lines appear in the tree.
        /// </summary>
        private System.Data.DataTable m_oLineItemInstallationCharges = new System.Data.DataTable();
        private System.Data.DataTable m_oLineItemHeldItems = new System.Data.DataTable();

        private IResourceSchedulingDataAccess m_oDa = null;
        private ResourceSchedulingConfiguration m_oConfig = null;
        private ReasonCodeList m_lReasonCodes;
        private int m_iLicenseID = 0;
        /// <summary>
        /// The reason code a cell held when the user entered it, recorded in CellEnter.
        /// CellValueChanged restores it if a deleted code is picked.
        /// </summary>
        private int m_iLastReasonCodeID = 0;
        private clsApplicationObject m_oAppObject;
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Sits between m_dtAdditionalCharges and dgvAdditionalCharges. Its Filter shows only the
        /// charges of the appointment chosen in cboAppointment, while the table keeps the rows of
        /// every appointment for the save.
        /// </summary>
        private BindingSource m_bsAdditionalCharges = null;

        private DataTable m_dtAdditionalCharges = null;
        /// <summary>
        /// The install appointment chosen in cboAppointment. The Leave handlers and the installer
        /// combo write the user's actual values straight into this object, and Accept saves every
        /// appointment object of every line.
        /// </summary>
        private LineItemInstallLineModification m_oApptInfo;

        /// <summary>
        /// True only while tsbDelete_Click removes a row. It stops the Amount cell validation from
        /// blocking the delete when the current cell is cleared.
        /// </summary>
        bool m_DeleteInProgress = false;
        private InstallerList m_oInstallers;
        /// <summary>
        /// Set around the touch-time RowFilter change in AfterSelect so RowValidating does not flag
        /// rows while the grid swaps lines.
        /// </summary>
        private bool m_bSkipValidation = false;

        /// <summary>
        /// The full lookup lists that the combo columns bind to. When filtering is on,
        /// CellBeginEdit gives a cell a narrowed copy and CellEndEdit puts the full list back.
        /// </summary>
        private TouchTimeDataList m_lstServices = null;
        private TouchTimeDataList m_lstProblems = null;
        private TouchTimeDataList m_lstComponents = null;
        /// <summary>
        /// Set the first time the Quote Notes tab is opened. Accept saves quote notes only after
        /// this, so notes that were never loaded are not overwritten.
        /// </summary>
        private bool m_QuoteNotesLoaded;

        public ServiceDetail(ResourceSchedulingClassLibrary.ServiceInformation Service, IResourceSchedulingDataAccess DataAccess, ResourceSchedulingConfiguration Config, int licenseID, Icon Icon, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            // InitializeComponent must run first because every control and column used below is
            // created there.
            InitializeComponent();

            #region Helpfile and Focusing
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            #endregion Helpfile

            this.Icon = Icon;
            // The history table is bound now but stays empty until the Related Service tab is
            // selected.
            dgvRelatedService.DataSource = dtHistoricaData;

            tbDescription.BackColor = Color.FromArgb(245, 245, 245);
            tbDescription.ForeColor = Color.FromArgb(64, 64, 64);

            m_oDa = DataAccess;
            m_oService = Service;
            m_oConfig = Config;
            m_iLicenseID = licenseID;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
           
            dgvInstallationCharges.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
            dgvAdditionalCharges.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
            dgvHeldItems.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;

            #region SetManufacturingWeightAndStatus
            // These quote-level figures show until a line is selected, and AfterSelect restores
            // them when the root or a group node is chosen. For example, line weights of 10.5, 0
            // and 4 display as 14.5.
            txtMfgStatus.Text = m_oService.Quote.ManufacturingStatus.ToString();
            txtProductWeight.Text = m_oService.Quote.LineItems.Sum(l => l.Weight).ToString();
            #endregion SetManufacturingWeightAndStatus

            #region Touch Times
            if (m_oConfig.ShowTouchTimes)
            {
                dgvTouchTimes.SuspendLayout();
                // The query runs only when the quote has lines. Otherwise the empty table created
                // by the field initializer stays as the grid's source.
                if (m_oService.Quote.LineItems.Count > 0)
                {
                    dtLineItemTouchTimes = m_oDa.GetTouchTimeInfoForQuote(m_oService.Quote);
                    // No row has an empty LineItemID, so the grid starts empty until a line node
                    // is selected.
                    dtLineItemTouchTimes.DefaultView.RowFilter = "LineItemID = ''";
                }
                // The lookup tables are needed both for the combo lists below and for the time
                // lookup in CellPainting.
                dsTouchTimeInfo = m_oDa.GetTouchTimeData(licenseID);

                // Only the columns added below appear in the grid. Rows bind to them by column
                // name, so a renamed table column would leave its grid column blank.
                dgvTouchTimes.AutoGenerateColumns = false;
                dgvTouchTimes.DataSource = dtLineItemTouchTimes;

                // This column must exist under the name LineItemID: DefaultValuesNeeded writes the
                // selected line's ID into it and CellPainting reads it to find the line quantity.
                dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeTextColumn("LineItemID", "LineItemID", false));

                int iColIndex;
                // The reason code column exists only when reason codes are enabled. CellEnter and
                // CellValueChanged act on a column named ReasonCodeID.
                if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.UseReasonCodes)
                {
                    m_lReasonCodes = m_oDa.GetServiceReasonCodes();
                    iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Reason Code", m_lReasonCodes, "DisplayName", "ID", "ReasonCodeID"));
                    dgvTouchTimes.Columns[iColIndex].MinimumWidth = 150;
                    dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

                // The three lists are built before their columns because the combo columns take
                // them as data sources. They use ByteID as the value member.
                m_lstComponents = LoadTouchTimesFromTable(dsTouchTimeInfo.Tables["TouchTimeComponents"], "Name", "TouchTimeComponentID");
                m_lstProblems = LoadTouchTimesFromTable(dsTouchTimeInfo.Tables["TouchTimeProblems"], "Name", "TouchTimeProblemID");
                m_lstServices = LoadTouchTimesFromTable(dsTouchTimeInfo.Tables["TouchTimeServices"], "Name", "TouchTimeServiceID");

                if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes)
                {
                    //Empty entry so that users can clear out values. Value of zero indicates no value is selected.
                    m_lstComponents.Insert(0, CreateNullTouchTime());
                    // Filtering keeps entries with ID 0, so this blank entry remains selectable
                    // even in a narrowed list.
                    m_lstProblems.Insert(0, CreateNullTouchTime());
                    m_lstServices.Insert(0, CreateNullTouchTime());
                }
                // When a display order is configured, the three lookup columns are added in that
                // order. Each case also stores its column so the filtering handlers can find it by
                // index.
                if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.TouchTimesDisplayOrder.Count > 0)
                {
                    int i = 0;
                    foreach (TouchTimesContext header in m_oConfig.TouchTimeConfig.TouchTimesDisplayOrder)
                    {
                        switch (header)
                        {
                            case TouchTimesContext.TouchTimeComponents:
                                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Component", m_lstComponents, "Name", "ByteID", "TouchTimeComponentID"));
                                m_oColComponent = dgvTouchTimes.Columns[iColIndex];
                                dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                                break;
                            case TouchTimesContext.TouchTimeProblems:
                                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Problem", m_lstProblems, "Name", "ByteID", "TouchTimeProblemID"));
                                m_oColProblem = dgvTouchTimes.Columns[iColIndex];
                                dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                                break;
                            case TouchTimesContext.TouchTimeServices:
                                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Service", m_lstServices, "Name", "ByteID", "TouchTimeServiceID"));
                                m_oColService = dgvTouchTimes.Columns[iColIndex];
                                dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                                break;
                        }
                        i++;
                    }
                }
                else
                {
                    // Without a configured order the columns appear as Service, Problem, then
                    // Component.
                    iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Service", m_lstServices, "Name", "ByteID", "TouchTimeServiceID"));
                    m_oColService = dgvTouchTimes.Columns[iColIndex];
                    dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                    dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                    iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Problem", m_lstProblems, "Name", "ByteID", "TouchTimeProblemID"));
                    m_oColProblem = dgvTouchTimes.Columns[iColIndex];
                    dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                    dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                    iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeComboBoxLookupColumn("Component", m_lstComponents, "Name", "ByteID", "TouchTimeComponentID"));
                    m_oColComponent = dgvTouchTimes.Columns[iColIndex];
                    dgvTouchTimes.Columns[iColIndex].MinimumWidth = 100;
                    dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                }

                // The remaining columns follow the lookup columns in a fixed order: rate type,
                // crew size, skill level, quantity and the two check boxes.
                iColIndex = dgvTouchTimes.Columns.Add(new ZALDETIA.CommonLibrary.DataGidViewEnumComboBoxColumn<ZALDETIA.CommonLibrary.TouchTimeRateType>("Type", "Type"));
                dgvTouchTimes.Columns[iColIndex].MinimumWidth = 75;
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;

                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeTextColumn("CrewSize", "Crew Size", true));
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeTextColumn("SkillLevel", "Skill Level", true));
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeTextColumn("Quantity", "Qty", true));
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeCheckBoxColumn("MultiplyByLineQty", "Mult by Line Qty", true));
                dgvTouchTimes.Columns[iColIndex].Width = 50;//Override to allow header to display completely
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeCheckBoxColumn("Complete", "Complete", true));
                dgvTouchTimes.Columns[iColIndex].Width = 65;//Override to allow header to display completely
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

                // TouchTime and TotalTimeDisplay are unbound text columns created by name. Their
                // values exist only because CellPainting computes and writes them when cells are
                // drawn.
                iColIndex = dgvTouchTimes.Columns.Add("TouchTime", "TouchTime");
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                dgvTouchTimes.Columns[iColIndex].ReadOnly = true;

                iColIndex = dgvTouchTimes.Columns.Add("TotalTimeDisplay", "Total Time");
                dgvTouchTimes.Columns[iColIndex].AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                dgvTouchTimes.Columns[iColIndex].ReadOnly = true;

                // A hidden column that receives the numeric total from CellPainting.
                // UpdateTouchTimeTotals sums this column, not the display column, which shows 0
                // for completed rows.
                iColIndex = dgvTouchTimes.Columns.Add(DataGridViewHelper.MakeTextColumn("TotalTime", "TotalTimeHidden", false));

                // The grid starts locked, and the LastSelected setter unlocks it when a line of an
                // editable type is chosen.
                dgvTouchTimes.AllowUserToAddRows = false;
                dgvTouchTimes.ReadOnly = true;

                dgvTouchTimes.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
                dgvTouchTimes.AlternatingRowsDefaultCellStyle.ForeColor = Color.Black;
                dgvTouchTimes.AlternatingRowsDefaultCellStyle.SelectionBackColor = m_oConfig.AlternateRowColor;
                dgvTouchTimes.AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black;
                // Selection colors equal the normal colors, so selected rows look the same as
                // unselected ones in both plain and alternating rows.
                dgvTouchTimes.DefaultCellStyle.SelectionBackColor = dgvTouchTimes.DefaultCellStyle.BackColor;
                dgvTouchTimes.DefaultCellStyle.SelectionForeColor = Color.Black;

                dgvTouchTimes.ResumeLayout();
            }
            else
            {
                // With touch times off the tab is removed, and every touch-time handler first
                // checks ShowTouchTimes before using the grid or its lookup lists.
                tcLower.TabPages.Remove(tpTouchTimes);
            }
            #endregion Touch Times

            #region Installation Charges
            if (m_oConfig.ShowInstallationCharges)
            {
                m_oLineItemInstallationCharges = m_oDa.GetLineItemInstallationChargesForQuote(m_oService.Quote.QuoteID, m_oAppObject.User.UserContext);
                // The same empty-match filter as the touch-time grid hides every charge until a
                // line is selected.
                m_oLineItemInstallationCharges.DefaultView.RowFilter = "LineItemID = ''";
                dgvInstallationCharges.AutoGenerateColumns = false;
                dgvInstallationCharges.DataSource = m_oLineItemInstallationCharges;
            }
            else
            {
                tcLower.TabPages.Remove(tpInstallationCharges);
            }
            #endregion

            #region Held Items
            if (m_oConfig.RetentionEnabled)
            {
                // The held-items tab stays only when retention is enabled and the quote has at
                // least one schedulable held item. Otherwise it is removed in either else branch.
                m_oLineItemHeldItems = m_oDa.GetSchedulableHeldItemsForQuote(m_oService.Quote.QuoteID);
                if (m_oLineItemHeldItems.Rows.Count > 0)
                {
                    dgvHeldItems.SuspendLayout();
                    dgvHeldItems.AllowUserToAddRows = false;
                    dgvHeldItems.ReadOnly = true;

                    dgvHeldItems.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
                    dgvHeldItems.AlternatingRowsDefaultCellStyle.ForeColor = Color.Black;
                    dgvHeldItems.AlternatingRowsDefaultCellStyle.SelectionBackColor = m_oConfig.AlternateRowColor;
                    dgvHeldItems.AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black;
                    dgvHeldItems.DefaultCellStyle.SelectionBackColor = dgvHeldItems.DefaultCellStyle.BackColor;
                    dgvHeldItems.DefaultCellStyle.SelectionForeColor = Color.Black;

                    m_oLineItemHeldItems.DefaultView.RowFilter = "LineItemID = ''";
                    dgvHeldItems.AutoGenerateColumns = false;
                    dgvHeldItems.DataSource = m_oLineItemHeldItems;
                    dgvHeldItems.ResumeLayout();
                }
                else
                {
                    tcLower.TabPages.Remove(tpHeldItems);
                }
            }
            else
            {
                tcLower.TabPages.Remove(tpHeldItems);
            }
            #endregion

            #region QuoteNotes

            // The Quote Notes tab is removed when there is no note configuration or no configured
            // note is visible at quote level. Accept then skips saving quote notes because the tab
            // is no longer contained.
            if (m_oConfig.QuoteNoteConfigs == null || !m_oConfig.QuoteNoteConfigs.Any(NoteConfig => NoteConfig.VisibleAtQuoteLevel))
            {
                if (tcTabContainer.TabPages.Contains(tpQuoteNotes))
                {
                    tcTabContainer.TabPages.Remove(tpQuoteNotes);
                }
            }
            #endregion

            // HIDE the line item detail panel if all tabs are hidden (no need to display to the dispatcher)
            if (!m_oConfig.ShowTouchTimes 
                && !m_oConfig.ShowInstallationCharges 
                && !m_oConfig.ShowInstallLineFields 
                && !m_oConfig.RetentionEnabled)
            {
                // ShowInstallLineFields counts here because the installation tab can be added to
                // the lower tab control later, in AfterSelect.
                splitContainer1.Panel2Collapsed = true;
               
            }

            //Format the related service
            dgvRelatedService.AlternatingRowsDefaultCellStyle.BackColor = m_oConfig.AlternateRowColor;
            dgvRelatedService.AlternatingRowsDefaultCellStyle.ForeColor = Color.Black;
            dgvRelatedService.AlternatingRowsDefaultCellStyle.SelectionBackColor = m_oConfig.AlternateRowColor;
            dgvRelatedService.AlternatingRowsDefaultCellStyle.SelectionForeColor = Color.Black;
            dgvRelatedService.DefaultCellStyle.SelectionBackColor = dgvRelatedService.DefaultCellStyle.BackColor;
            dgvRelatedService.DefaultCellStyle.SelectionForeColor = Color.Black;

            // The installation tab is always taken out at startup. AfterSelect adds it back only
            // for install lines that have appointments.
            tcLower.TabPages.Remove(tpInstallation);

            // Without a stored ship date the picker keeps its default value, and Accept writes
            // whatever the picker shows.
            if (m_oService.ShipDate != null)
            {
                dtpShipDate.Value = m_oService.ShipDate.Value;
            }

            // The product code and quantity panel stays hidden until a line node is selected.
            splitPnlDetails.Panel2Collapsed = true;

            // The tree must be built after the installation charges table is loaded, because
            // RefreshTreeView looks up rows in it.
            RefreshTreeView();

            // The notes control only receives its context here. Its contents are loaded the first
            // time the Quote Notes tab is opened.
            ctrlQuoteNotes.AppObject = m_oAppObject;
            ctrlQuoteNotes.ProgrammingPoints = m_oProgrammingPoints;
            
        }

        /// <summary>
        /// Prepares an empty touch time entry
        /// </summary>
        /// <returns></returns>
        private TouchTimeData CreateNullTouchTime()
        {
            // ID 0 means "no value" to the filter methods and to RowValidating. The single-space
            // name lets the combo show a visibly blank choice.
            TouchTimeData data = new TouchTimeData();
            data.ID = 0;
            data.Name = " ";
            return data;
        }


        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            // After the framework scales the form, the same factor is passed to
            // UIHelper.ScaleRemainingControls for this form.
            base.ScaleControl(factor, specified);
            UIHelper.ScaleRemainingControls(this, factor);
        }


        /// <summary>
        /// Convert the result of GetTouchTimeData from the database to a list of TouchTimeData structures, which matches the
        /// structures returned by the new methods
        /// </summary>
        /// <param name="table"></param>
        /// <param name="FieldName"></param>
        /// <param name="FieldID"></param>
        /// <returns></returns>
        private TouchTimeDataList LoadTouchTimesFromTable(DataTable table, string FieldName, string FieldID)
        {
            // Each row becomes one TouchTimeData with its Name and ID read from the given column
            // names. Convert.ToString turns a DBNull name into an empty string, but a DBNull ID
            // makes Convert.ToInt32 throw.
            var ret = new TouchTimeDataList();
            foreach (DataRow row in table.Rows)
            {
                var d = new TouchTimeData();
                d.Name = Convert.ToString(row[FieldName]);
                d.ID = Convert.ToInt32(row[FieldID]);
                ret.Add(d);
            }

            return ret;
        }

        /// <summary>
        /// Filters the list of components by the selected problem and service. If both problem and service are 0, no filtering
        /// is performed, and the complete component list is returned
        /// </summary>
        /// <param name="components"></param>
        /// <param name="problemID"></param>
        /// <param name="serviceID"></param>
        /// <returns></returns>
        private TouchTimeDataList CreateFilteredComponentList(TouchTimeDataList components, int problemID, int serviceID)
        {
            // Filtering applies once either neighbor has a real ID. The data-access call takes the
            // service ID first and the problem ID second. Entries with ID 0 are always kept so the
            // blank choice survives. For example, with problem 3 and service 0, a component list
            // of {0, 5, 7}, where only 7 is related, returns {0, 7}.
            if(problemID > 0 || serviceID > 0)
            {
                var ret = new TouchTimeDataList();
                var relationships = m_oDa.GetTouchTimeComponentRelationships(serviceID, problemID);
                foreach(var component in components)
                {
                    if(component.ID == 0 || relationships.Contains(component.ID))
                    {
                        ret.Add(component);
                    }
                }

                return ret;
            }

            // With neither problem nor service chosen, the caller's own list instance is returned
            // without a database call.
            return components;
        }

        /// <summary>
        /// Filters the list of services by the selected problem and component. If both problem and component are 0, no filtering
        /// is performed, and the complete service list is returned
        /// </summary>
        /// <param name="service"></param>
        /// <param name="problemID"></param>
        /// <param name="componentID"></param>
        /// <returns></returns>
        private TouchTimeDataList CreateFilteredServiceList(TouchTimeDataList service, int problemID, int componentID)
        {
            // Same rule as the component filter, but the relationship query takes the problem ID
            // first and the component ID second. The blank ID 0 entry is always kept.
            if (problemID > 0 || componentID > 0)
            {
                var ret = new TouchTimeDataList();
                var relationships = m_oDa.GetTouchTimeServiceRelationships(problemID, componentID);
                foreach (var serv in service)
                {
                    if (serv.ID == 0 || relationships.Contains(serv.ID))
                    {
                        ret.Add(serv);
                    }
                }

                return ret;
            }

            return service;
        }

        /// <summary>
        /// Filters the list of problems by the selected component and service. If both component and service are 0, no filtering
        /// is performed, and the complete problem list is returned
        /// </summary>
        /// <param name="problems"></param>
        /// <param name="componentID"></param>
        /// <param name="serviceID"></param>
        /// <returns></returns>
        private TouchTimeDataList CreateFilteredProblemList(TouchTimeDataList problems, int componentID, int serviceID)
        {
            // Same rule again. Here the relationship query takes the service ID first and the
            // component ID second, which differs from the parameter order of this method.
            if (componentID > 0 || serviceID > 0)
            {
                var ret = new TouchTimeDataList();
                var relationships = m_oDa.GetTouchTimeProblemRelationships(serviceID, componentID);
                foreach (var problem in problems)
                {
                    if (problem.ID == 0 || relationships.Contains(problem.ID))
                    {
                        ret.Add(problem);
                    }
                }

                return ret;
            }

            return problems;
        }

        /// <summary>
        /// Refreshes the Line Item Tree View
        /// </summary>
        private void RefreshTreeView()
        {
            // The tree is rebuilt from scratch: one root labeled with the quote number, up to six
            // group nodes, and one child per line item that carries the LineItemInformation in its
            // Tag.
            var root = new TreeNode("Quote: " + m_oService.Quote.QuoteNumber);

            TreeNode tnServiceLines = new TreeNode("Service Lines");
            TreeNode tnInstallLines = new TreeNode("Install Lines");
            TreeNode tnLineItems = new TreeNode("Line Items");
            TreeNode tnInstallableLines = new TreeNode("Installable Lines");
            TreeNode tnReturnLines = new TreeNode("Return Lines");
            TreeNode tnHeldItemLines = new TreeNode("Lines with Held Items");

            foreach(var item in m_oService.Quote.LineItems)
            {
                TreeNode child = new TreeNode(item.LineItemNumber);
                child.Tag = item;
                // Using the line number as the node key lets ContainsKey drop a later line that
                // has the same number as one already in its group.
                child.Name = child.Text;

                if (item.ServiceType != null)
                {
                    if (item.ServiceType == AppointmentType.Install)
                    {
                        // Install lines are split three ways. Choice lines go under Install Lines,
                        // Installable lines go under Installable Lines, and any other install line
                        // is listed under Install Lines only when the installation charges table
                        // has a row for it.
                        if(item.Installable == Installable.Choice)
                        {
                            if (!tnInstallLines.Nodes.ContainsKey(child.Text))
                            {
                                tnInstallLines.Nodes.Add(child);
                            }
                        }else if(item.Installable == Installable.Installable)
                        {
                            if (!tnInstallableLines.Nodes.ContainsKey(child.Text))
                            {
                                tnInstallableLines.Nodes.Add(child);
                            }

                        }
                        else
                            {
                            // The Select call matches the Guid text of the line's ID against
                            // LineItemID in the charges table loaded by the constructor.
                            var row = (m_oLineItemInstallationCharges.Select("LineItemID = '" + item.LineItemID.ToString() + "'"));
                            if (row != null && row.Length > 0)
                            {
                                if (!tnInstallLines.Nodes.ContainsKey(child.Text))
                                {
                                    tnInstallLines.Nodes.Add(child);
                                }
                            }
                        }
                    }
                    else if (item.ServiceType == AppointmentType.Service)
                    {
                        if (!tnServiceLines.Nodes.ContainsKey(child.Text))
                        {
                            tnServiceLines.Nodes.Add(child);
                        }
                    }
                    else if (item.ServiceType == AppointmentType.Return)
                    {
                        if (!tnReturnLines.Nodes.ContainsKey(child.Text))
                        {
                            tnReturnLines.Nodes.Add(child);
                        }
                    }
                    else if (item.ServiceType == AppointmentType.HeldItems)
                    {
                        if (!tnHeldItemLines.Nodes.ContainsKey(child.Text))
                        {
                            tnHeldItemLines.Nodes.Add(child);
                        }
                    }
                    else
                    {
                        if (!tnLineItems.Nodes.ContainsKey(child.Text))
                        {
                            tnLineItems.Nodes.Add(child);
                        }
                    }
                }
                else
                {
                        if (!tnLineItems.Nodes.ContainsKey(child.Text))
                        {
                            tnLineItems.Nodes.Add(child);
                        }
                    
                }                        
            }

            // BeginUpdate and EndUpdate bracket the clear-and-fill so the tree redraws once.
            this.tvLineItems.BeginUpdate();
            this.tvLineItems.Nodes.Clear();

            // Groups are attached in a fixed order, and a group without children is left out
            // entirely.
            if (tnServiceLines.Nodes.Count > 0)
            {
                root.Nodes.Add(tnServiceLines);
            }
            if (tnInstallLines.Nodes.Count > 0)
            {
                root.Nodes.Add(tnInstallLines);
            }
            if (tnInstallableLines.Nodes.Count > 0)
            {
                root.Nodes.Add(tnInstallableLines);
            }
            if (tnReturnLines.Nodes.Count > 0)
            {
                root.Nodes.Add(tnReturnLines);
            }
            if (tnLineItems.Nodes.Count > 0)
            {
                root.Nodes.Add(tnLineItems);
            }
            if (tnHeldItemLines.Nodes.Count > 0)
            {
                root.Nodes.Add(tnHeldItemLines);
            }

            tvLineItems.Nodes.Add(root);
            // ExpandAll is needed because the tree hides its plus and minus buttons, so users
            // could not open collapsed groups.
            tvLineItems.ExpandAll();
            tvLineItems.EndUpdate();
        }



        /// <summary>
        /// The result is the text of the configured line note fields for one line, each on its own
        /// line, followed by one blank line when any note was found. It is empty when no note
        /// configs exist or the line has no notes XML.
        /// </summary>
        private string GetLineNotes(LineItemInformation oItem)
        {
            var sb = new StringBuilder();
            if (m_oConfig.QuoteNoteConfigs != null && m_oConfig.QuoteNoteConfigs.Count > 0)
            {
                if (!string.IsNullOrEmpty(oItem.LineNotes))
                {
                    var notevalue = false;
                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(oItem.LineNotes);
                    // Every value of the flag enum is tested against the configured field set,
                    // skipping None, so several note types can be combined in one result.
                    foreach (ResourceSchedulingAppointmentNoteFields noteField in Enum.GetValues(typeof(ResourceSchedulingAppointmentNoteFields)))
                    {
                        if (noteField != ResourceSchedulingAppointmentNoteFields.None && (m_oConfig.LineNoteFieldsForAppointments & noteField) == noteField)
                        {
                            int noteindex = (int)noteField - 1;//Index = note type value -1. Service = 1.  index = 0
                            // The index also picks the entry in QuoteNoteConfigs, so the list must
                            // contain an entry for each configured flag value.
                            if (m_oConfig.QuoteNoteConfigs[noteindex].VisibleAtLineItemLevel)
                            {
                                // The element name is the lowercased enum name under a notes root.
                                // For the Service field the lookup is "notes/service", and a
                                // missing element counts as empty.
                                var node = doc.SelectSingleNode("notes/" + noteField.ToString().ToLower());
                                var note = (node == null) ? "" : node.InnerText;
                                if (!string.IsNullOrEmpty(note))
                                {
                                    sb.AppendLine(note);
                                    notevalue = true;
                                }
                            }
                        }
                    }
                    if (notevalue)
                    {
                        sb.AppendLine();//Add a space at the bottom of notes
                    }
                }
            }

            return sb.ToString();
        }

        private void tvLineItems_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // The line ID column of the charges grid is hidden on every selection.
            chLineItemID.Visible = false;
            // Only line nodes carry a LineItemInformation tag. The root and group nodes have none
            // and fall through to the quote-level branch below.
            if (e.Node.Tag != null && e.Node.Tag.GetType() == typeof(LineItemInformation))
            {
                LineItemInformation oItem = (LineItemInformation)e.Node.Tag;
                // Assigning LastSelected saves the previous line's description first and then sets
                // the edit state of the description, product code and touch-time grid for this
                // line.
                LastSelected = oItem;

                #region Description
                tbDescription.Text = oItem.Description;
                if (m_oConfig.ShowProductCodes)
                {
                    splitPnlMoreDetails.Panel1Collapsed = false;
                    tbProductCode.Text = oItem.ProductCode;
                }
                else
                {
                    splitPnlMoreDetails.Panel1Collapsed = true;
                }
                splitPnlDetails.Panel2Collapsed = false;
                #endregion

                txtLineQty.Text = oItem.Quantity.ToString();
                txtMfgStatus.Text = oItem.ManufacturingStatus.ToString();
                // A weight of zero or less shows as blank instead of 0.
                txtProductWeight.Text = (oItem.Weight > 0) ? oItem.Weight.ToString() : string.Empty; 
                rhLineNotes.Text = GetLineNotes(oItem);
                #region Touch Times
                if (m_oConfig.ShowTouchTimes)
                {
                    m_bSkipValidation = true;
                    // Validation is suppressed while the filter changes, because RowValidating
                    // would otherwise check rows as the grid moves its current row off the
                    // previous line.
                    dtLineItemTouchTimes.DefaultView.RowFilter = "LineItemID = '" + oItem.LineItemID.ToString() + "'";
                    m_bSkipValidation = false;
                }
                #endregion

                if (m_oConfig.ShowInstallationCharges)
                {
                    m_oLineItemInstallationCharges.DefaultView.RowFilter = "LineItemID = '" + oItem.LineItemID.ToString() + "'";
                }

                if (m_oConfig.RetentionEnabled)
                {
                    m_oLineItemHeldItems.DefaultView.RowFilter = "LineItemID = '" + oItem.LineItemID.ToString() + "'";
                }

                if (m_oConfig.ShowInstallLineFields)
                {
                    // The installation tab is shown only when install line fields are enabled and
                    // the line is an Install line of Choice kind with at least one appointment.
                    // Every other case removes it.
                    if (oItem.ServiceType != null && oItem.ServiceType == AppointmentType.Install && oItem.Installable == Installable.Choice && oItem.LineItemInstallLineModificationList != null && oItem.LineItemInstallLineModificationList.Count > 0)
                    {
                        // A fresh BindingContext gives the combo its own currency manager for the
                        // appointment list, so its selection is not shared with other bindings to
                        // that list.
                        cboAppointment.BindingContext = new BindingContext();
                        cboAppointment.DataSource = oItem.LineItemInstallLineModificationList;
                        cboAppointment.DisplayMember = "AppointmentDisplayName";
                        cboAppointment.ValueMember = "AppointmentID";
                    
                        // "F" formats with the culture's default number of decimals, for example 3
                        // displays as 3.00.
                        txtPlannedOpenings.Text = oItem.Quantity.ToString("F");
                        txtPlannedInstallCharge.Text = oItem.DealerPrice.ToString("F");
                        txtPlannedInstaller.Text = oItem.PlannedInstallerName;

                        if (!tcLower.TabPages.Contains(tpInstallation))
                        {
                            tcLower.TabPages.Add(tpInstallation);
                        }
                    }
                    else
                    {
                        if (tcLower.TabPages.Contains(tpInstallation))
                        {
                            tcLower.TabPages.Remove(tpInstallation);
                        }
                    }
                }
                else
                {
                    if (tcLower.TabPages.Contains(tpInstallation))
                    {
                        tcLower.TabPages.Remove(tpInstallation);
                    }
                }
            }
            else
            {
                LastSelected = null;

                // With no line selected, the touch-time, charges and held-item grids show rows for
                // all lines of the quote, and the details panel shows the quote-level status and
                // weight again.
                tbDescription.Text = "Quote: " + m_oService.Quote.QuoteNumber;
                if (m_oConfig.ShowTouchTimes)
                {
                    dtLineItemTouchTimes.DefaultView.RowFilter = "";
                }

                if (m_oConfig.ShowInstallationCharges)
                {
                    m_oLineItemInstallationCharges.DefaultView.RowFilter = string.Empty;
                }
                if (m_oConfig.RetentionEnabled)
                {
                    m_oLineItemHeldItems.DefaultView.RowFilter = string.Empty;
                }

                splitPnlDetails.Panel2Collapsed = true;

                txtMfgStatus.Text = m_oService.Quote.ManufacturingStatus.ToString();
                txtProductWeight.Text = m_oService.Quote.LineItems.Sum(l => l.Weight).ToString();
                rhLineNotes.Text = string.Empty;
            }

        }

        private void dgvTouchTimes_DefaultValuesNeeded(object sender, DataGridViewRowEventArgs e)
        {
            if (m_oConfig.ShowTouchTimes)
            {
                if (LastSelected != null)
                {
                    // A new touch-time row is tied to the line being viewed, which is how
                    // RowFilter keeps showing it. It starts with Quantity 1 and multiplication by
                    // the line quantity turned on.
                    e.Row.Cells["LineItemID"].Value = m_oLastSelected.LineItemID;
                }
                e.Row.Cells["Quantity"].Value = 1;
                e.Row.Cells["MultiplyByLineQty"].Value = true;
            }
        }

        private void tcTabContainer_Selected(object sender, TabControlEventArgs e)
        {
            if (e.Action == TabControlAction.Selected && e.TabPage.Equals(tpRelatedService))
            {
                // A task ID of -1 loads history for the whole quote. Any other value loads the
                // history of that workflow task. The table is filled again each time the tab is
                // selected.
                if (m_oService.QuoteWFTaskID == -1)
                {
                    m_oDa.FillHistoricalServiceTable(m_oService.Quote.QuoteID, ref dtHistoricaData);
                }
                else
                {
                    m_oDa.GetScheduledQuoteTaskHistory(m_oService.QuoteWFTaskID, ref dtHistoricaData);
                }

                dgvRelatedService.DataSource = dtHistoricaData;

                // Auto-sizing is turned off while the minimum widths are set and then back to
                // Fill, so the columns fill the grid without getting narrower than 105 pixels.
                dgvRelatedService.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
                for (int i = 0; i < dgvRelatedService.Columns.Count; i++)
                {
                    dgvRelatedService.Columns[i].MinimumWidth = 105;
                }
                dgvRelatedService.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;


                // CancelledBy is hidden from the grid but still read by
                // tcTabContainer_SelectedIndexChanged to build tooltips. The confirmation columns
                // are hidden only when the confirmation process is off and the columns exist.
                dgvRelatedService.Columns["CancelledBy"].Visible = false;

                if(!m_oConfig.ConfirmationProcess)
                {
                    if (dgvRelatedService.Columns["ConfirmationDate"] != null)
                    {
                        dgvRelatedService.Columns["ConfirmationDate"].Visible = false;
                    }
                    if (dgvRelatedService.Columns["ConfirmedBy"] != null)
                    {
                        dgvRelatedService.Columns["ConfirmedBy"].Visible = false;
                    }
                }
            }
        }
        
        private void dgvTouchTimes_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            if (m_oConfig.ShowTouchTimes)
            {
                // The TouchTime cell is computed while it is painted. Its value is found only when
                // the row has problem, component and service IDs, and stays untouched otherwise.
                if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && dgvTouchTimes.Columns[e.ColumnIndex].Name == "TouchTime"
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeProblemID"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeComponentID"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeServiceID"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeProblemID"].Value != DBNull.Value
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeComponentID"].Value != DBNull.Value
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeServiceID"].Value != DBNull.Value)
                {
                    // The three byte IDs are inserted as numbers into a Select filter on the
                    // relationships table. The first match's parent row through fk_TouchTimeID
                    // supplies the Time.
                    DataRow[] drLookUp = dsTouchTimeInfo.Tables["TouchTimeRelationships"].Select(
                        "TouchTimeProblemID = " + dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeProblemID"].Value?.ToString()
                    + " AND TouchTimeComponentID = " + dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeComponentID"].Value?.ToString()
                    + " AND TouchTimeServiceID = " + dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeServiceID"].Value?.ToString());

                    // When no relationship exists for the combination, the cell is set to DBNull,
                    // which also stops the total from being computed for this row.
                    dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTime"].Value =
                        drLookUp.Length > 0 ? drLookUp[0].GetParentRows("fk_TouchTimeID")[0]["Time"] : DBNull.Value;
                }
                else if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && dgvTouchTimes.Columns[e.ColumnIndex].Name == "TotalTimeDisplay"
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTime"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["Quantity"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["MultiplyByLineQty"].Value != null
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTime"].Value != DBNull.Value
                    && dgvTouchTimes.Rows[e.RowIndex].Cells["Quantity"].Value != DBNull.Value)
                {
                    // The line quantity comes from the quote line named in the row's LineItemID.
                    // It is floored to a whole number and stays 1 when no line matches.
                    Guid gLineID = new Guid(dgvTouchTimes.Rows[e.RowIndex].Cells["LineItemID"].Value.ToString());
                    LineItemInformation itm = m_oService.Quote.LineItems.Find(line => line.LineItemID == gLineID);
                    int iLineQty = 1;

                    if (itm != null)
                    {
                        iLineQty = Convert.ToInt32(Math.Floor(itm.Quantity));
                    }
                    int iTouchTime = Convert.ToInt32(dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTime"].Value);
                    int iQuantity = Convert.ToInt32(dgvTouchTimes.Rows[e.RowIndex].Cells["Quantity"].Value);
                    bool bMultiplyByLineQty = false;
                    if (dgvTouchTimes.Rows[e.RowIndex].Cells["MultiplyByLineQty"].Value != DBNull.Value)
                    {
                        bMultiplyByLineQty = Convert.ToBoolean(dgvTouchTimes.Rows[e.RowIndex].Cells["MultiplyByLineQty"].Value);
                    }

                    // Worked example: a touch time of 15 with Quantity 2 on a line of quantity 3.7
                    // gives 15 × 2 = 30, then 30 × 3 = 90 when the multiply box is checked.
                    int iTotalTime = iTouchTime * iQuantity;

                    if (bMultiplyByLineQty)
                    {
                        iTotalTime = iTotalTime * iLineQty;
                    }

                    // A completed row displays the string "0", but the hidden TotalTime still
                    // receives the full value, which UpdateTouchTimeTotals needs for the overall
                    // total.
                    if (dgvTouchTimes.Rows[e.RowIndex].Cells["Complete"].Value != DBNull.Value
                        && Convert.ToBoolean(dgvTouchTimes.Rows[e.RowIndex].Cells["Complete"].Value))
                    {
                        dgvTouchTimes.Rows[e.RowIndex].Cells["TotalTimeDisplay"].Value = (0).ToString();
                    }
                    else
                    {
                        dgvTouchTimes.Rows[e.RowIndex].Cells["TotalTimeDisplay"].Value = iTotalTime;
                    }
                    dgvTouchTimes.Rows[e.RowIndex].Cells["TotalTime"].Value = iTotalTime;
                }
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Any touch-time row carrying error text, from RowValidating or DataError, stops the
            // save and shows that text. The form stays open.
            foreach (DataGridViewRow row in dgvTouchTimes.Rows)
            {
                if (row.ErrorText != null && row.ErrorText.Length > 0)//if there is an error on any row, do not save.
                {
                    MessageBox.Show(row.ErrorText);
                    return;
                }
            }

            if (m_oConfig.ShowInstallLineFields)
            {
                // The appointment currently on screen is checked and updated first. A missing
                // installer, or charge or openings text that does not parse as a decimal, shows an
                // error and stops the save.
                if (m_oApptInfo != null)
                {
                    if (cboActualInstaller.SelectedIndex > -1)
                    {
                        Installer inst = (Installer)cboActualInstaller.SelectedItem;
                        m_oApptInfo.Installer = inst;
                    }
                    else
                    {
                        MessageBox.Show(ResourceSchedulingResource.Strings.PleaseSelectAnInstallerForEachAppointmentOnEachLine, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        return;
                    }

                    m_oApptInfo.Comment = txtInstallationComments.Text;

                    decimal charge = 0;
                    if (decimal.TryParse(txtActualInstallCharge.Text, out charge))
                    {
                        m_oApptInfo.Charge = charge;
                    }
                    else
                    {
                        MessageBox.Show(ResourceSchedulingResource.Strings.PleaseEnterAValidNumericValueForTheActualInstallCharge, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        return;
                    }

                    decimal quantity = 0;
                    if (decimal.TryParse(txtActualOpenings.Text, out quantity))
                    {
                        m_oApptInfo.Quantity = quantity;
                    }
                    else
                    {
                        MessageBox.Show(ResourceSchedulingResource.Strings.PleaseEnterAValidNumericValueForTheActualNumberOfOpenings, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                        return;
                    }

                }

                // Second pass over every line: every appointment must have an installer with a
                // non-empty ID, and the sum of appointment quantities is compared with the planned
                // line quantity.
                foreach (LineItemInformation lineItem in m_oService.Quote.LineItems)
                {
                    decimal dQuantity = 0;

                    if (lineItem.LineItemInstallLineModificationList != null)
                    {

                        foreach (LineItemInstallLineModification iappt in lineItem.LineItemInstallLineModificationList)
                        {
                            dQuantity = dQuantity + (decimal)iappt.Quantity;

                            if (iappt.Installer == null || iappt.Installer.ID == Guid.Empty)
                            {
                                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseSelectAnInstallerForEachAppointmentOnEachLine, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                                return;
                            }

                        }

                        // For example, appointments of 2.00 and 1.00 on a line planned for 4.00
                        // give 3.00, so the user is asked to confirm. Answering No stops the save.
                        if (dQuantity != lineItem.Quantity)
                        {
                            if (MessageBox.Show(ResourceSchedulingResource.Strings.TheActualInstallQuantity + dQuantity.ToString("F") + ResourceSchedulingResource.Strings.ForInstallLine + lineItem.LineItemNumber + ResourceSchedulingResource.Strings.IsDifferentThanThePlannedQuantity + lineItem.Quantity.ToString("F") + ResourceSchedulingResource.Strings.AreYouSureYouWantToContinue,
                            ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) == System.Windows.Forms.DialogResult.No)
                            {
                                return;
                            }
                        }
                    }
                }

                // Only after all checks pass are the appointments saved one by one, followed by
                // the whole additional-charges table.
                foreach (LineItemInformation lineItem in m_oService.Quote.LineItems)
                {
                    if (lineItem.LineItemInstallLineModificationList != null)
                    {
                        foreach (LineItemInstallLineModification appointment in lineItem.LineItemInstallLineModificationList)
                        {
                            m_oDa.SaveLineItemInstallLineModification(appointment);
                        }
                    }
                }

                //save the additional charges table
                m_oDa.SaveLineItemAdditionalCharges(m_dtAdditionalCharges);
            }

            // Commit Description first.
            CommitDescription();

            // From here on the save runs in this order: the planned ship date from the picker, the
            // touch-time table when shown, and every line description, then quote notes.
            m_oDa.UpdatePlannedShipDates(m_oService.Quote.QuoteID, dtpShipDate.Value);

            if (m_oConfig.ShowTouchTimes)
            {
                m_oDa.SaveTouchTimeInfoForQuote(dtLineItemTouchTimes);
            }
            m_oDa.UpdateLineItemDescriptions(m_oService.Quote.LineItems);

            // Quote notes are saved only when the tab is still on the form and its contents were
            // loaded, so notes never shown cannot be replaced with empty data.
            if (tcTabContainer.Contains(tpQuoteNotes) && m_QuoteNotesLoaded)
            {
                // A quotation object is built from the service's quote, the control copies its
                // edited notes into it, and those notes are saved under its ID.
                clsQuotation HistoryQuotation = m_oService.Quote.CreateCenterPointQuotation();
                ctrlQuoteNotes.AcquireDirtyData(HistoryQuotation);
                m_oDa.SaveQuoteNotes(HistoryQuotation.QuotationID, HistoryQuotation.Notes);
                // A history entry marked as a notes change is recorded only when a remote SQL data
                // access object is available.
                if (m_oAppObject.RemoteDataAccessSQL != null)
                {
                    //Make history entry and link notes to it
                    HistoryEntry oHistory = new HistoryEntry(HistoryQuotation.QuotationID);
                    oHistory.ID = Guid.NewGuid();
                    oHistory.Note = "From ResourceScheduling";
                    oHistory.HistoryAction = HistoryAction.NotesChanged;
                    HistoryEntryDetailHeaderList lHistoryDetailHeaders = new HistoryEntryDetailHeaderList();
                    m_oAppObject.RemoteDataAccessSQL.SaveResourceSchedulingQuoteNotesHistory(oHistory, HistoryQuotation.QuotationID);
                }

            }
            // DialogResult OK is set only on this path. Every early return leaves the dialog open.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }


        private void dgvTouchTimes_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            // With filtering on, the combo cell being edited gets a list narrowed by the other two
            // columns of its row. CellEndEdit puts the full list back afterwards.
            if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes)
            {
                //Component Filtering
                //Filter Components based on the other two columns.
                if (e.ColumnIndex == m_oColComponent.Index)
                {
                    var problemID = string.Empty;
                    var serviceID = string.Empty;
                    if (dgvTouchTimes[m_oColProblem.Index, e.RowIndex].Value != null)
                    {
                        problemID = dgvTouchTimes[m_oColProblem.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[m_oColService.Index, e.RowIndex].Value != null)
                    {
                        serviceID = dgvTouchTimes[m_oColService.Index, e.RowIndex].Value.ToString();
                    }
                    // Filtering starts as soon as either neighbor cell has any value, and text
                    // that does not parse leaves that ID at 0. For example, a problem of 3 and an
                    // empty service give CreateFilteredComponentList(list, 3, 0).
                    if (problemID.Length > 0 || serviceID.Length > 0)
                    {
                        int iProblemID = 0;
                        int iServiceID = 0;
                        int.TryParse(problemID, out iProblemID);
                        int.TryParse(serviceID, out iServiceID);

                        TouchTimeDataList filteredList = CreateFilteredComponentList(m_lstComponents, iProblemID, iServiceID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = filteredList;
                    }
                }

                //Problem Filtering
                //Filter Problems based on the other two columns.
                if (e.ColumnIndex == m_oColProblem.Index)
                {
                    String sComponentID = string.Empty;
                    String sServiceID = string.Empty;
                    if (dgvTouchTimes[m_oColComponent.Index, e.RowIndex].Value != null)
                    {
                        sComponentID = dgvTouchTimes[m_oColComponent.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[m_oColService.Index, e.RowIndex].Value != null)
                    {
                        sServiceID = dgvTouchTimes[m_oColService.Index, e.RowIndex].Value.ToString();
                    }
                    if (sComponentID.Length > 0 || sServiceID.Length > 0)
                    {
                        int iComponentID = 0;
                        int iServiceID = 0;
                        int.TryParse(sComponentID, out iComponentID);
                        int.TryParse(sServiceID, out iServiceID);

                        TouchTimeDataList filteredList = CreateFilteredProblemList(m_lstProblems, iComponentID, iServiceID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = filteredList;
                    }
                }

                //Service Filtering
                //Filter Services based on the other two columns.
                if (e.ColumnIndex == m_oColService.Index)
                {
                    String sComponentID = string.Empty;
                    String sProblemID = string.Empty;
                    if (dgvTouchTimes[m_oColComponent.Index, e.RowIndex].Value != null)
                    {
                        sComponentID = dgvTouchTimes[m_oColComponent.Index, e.RowIndex].Value.ToString();
                    }
                    if (dgvTouchTimes[m_oColProblem.Index, e.RowIndex].Value != null)
                    {
                        sProblemID = dgvTouchTimes[m_oColProblem.Index, e.RowIndex].Value.ToString();
                    }

                    if (sComponentID.Length > 0 || sProblemID.Length > 0)
                    {
                        int iComponentID = 0;
                        int iProblemID = 0;
                        int.TryParse(sComponentID, out iComponentID);
                        int.TryParse(sProblemID, out iProblemID);

                        // The filter method takes the problem ID before the component ID, the
                        // reverse of the order the cells are read here.
                        TouchTimeDataList filteredList = CreateFilteredServiceList(m_lstServices, iProblemID, iComponentID);
                        ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = filteredList;
                    }
                }
            }

        }


        private void dgvTouchTimes_CellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            string strValue = string.Empty;
            if (dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value != null)
            {
                strValue = dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value.ToString();
            }

            //End Component Filtering
            //Restore the complete component list.
            if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes && e.ColumnIndex == m_oColComponent.Index)
            {
                ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = m_lstComponents;
            }

            //End Problem Filtering
            //Restore the complete problem list.
            if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes && e.ColumnIndex == m_oColProblem.Index)
            {
                ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = m_lstProblems;
            }

            //End Service Filtering
            //Restore the complete service list.
            if (m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes && e.ColumnIndex == m_oColService.Index)
            {
                ((DataGridViewComboBoxCell)dgvTouchTimes[e.ColumnIndex, e.RowIndex]).DataSource = m_lstServices;
            }
        }

        private void dgvTouchTimes_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            if (m_oConfig.ShowTouchTimes && m_oConfig.TouchTimeConfig != null && m_oConfig.TouchTimeConfig.FilterTouchTimes && (e.Context & DataGridViewDataErrorContexts.Formatting) == DataGridViewDataErrorContexts.Formatting || (e.Context & DataGridViewDataErrorContexts.Parsing) == DataGridViewDataErrorContexts.Parsing)
            {
                string strMessage = ResourceSchedulingResource.Strings.OneOrMoreSelectionsIsNoLongerValidPleaseSelectAValidValueFromTheDropDownList;
                // The dialog appears once per form, but every failing row gets the message as
                // error text, which blocks Accept until the row is changed.
                if (!m_bInvalidSelectionMessageDisplayed)
                {
                    MessageBox.Show(strMessage, ResourceSchedulingResource.Strings.Error);
                    m_bInvalidSelectionMessageDisplayed = true;
                }

                var row = this.dgvTouchTimes.Rows[e.RowIndex];

                if (row != null)
                {
                    row.ErrorText = strMessage;
                }
            }
            else if (m_oConfig.ShowTouchTimes)
            {
                // Other data errors while touch times are shown report the error context, the
                // column name, the cell value and the exception message.
                MessageBox.Show(e.Context.ToString() + Environment.NewLine
                    + dgvTouchTimes.Columns[e.ColumnIndex].Name + ": " + dgvTouchTimes[e.ColumnIndex, e.RowIndex].Value.ToString()
                    + Environment.NewLine + e.Exception.Message);
            }
        }

        private void dgvTouchTimes_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (m_oConfig.ShowTouchTimes)
            {

                //Reason Code handling.  Check that if the reason code was changed that it is not deleted and a blank
                //is not selected.  On change of the problem we need to reset the fields.
                if (e.ColumnIndex >= 0 && e.RowIndex >= 0 && dgvTouchTimes.Columns[e.ColumnIndex].Name == "ReasonCodeID"
                    && dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != DBNull.Value)
                {
                    int iReasonCodeID = (int)dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;

                    for (int i = 0; i < m_lReasonCodes.Count; i++)
                    {
                        if (m_lReasonCodes[i].ID == iReasonCodeID)
                        {
                            if (m_lReasonCodes[i].Deleted)
                            {
                                ZALDETIABox.Show(ResourceSchedulingResource.Strings.ThisReasonCodeIsNotValidAsItHasBeenDeleted,
                                    ResourceSchedulingResource.Strings.ReasonCode);
                                if (m_iLastReasonCodeID > 0)
                                {
                                    dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = m_iLastReasonCodeID;
                                }
                                else
                                {
                                    dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value = DBNull.Value;
                                }
                            }
                            // The search stops at the first code with a matching ID, whether it is
                            // deleted or not.
                            break;
                        }
                    }
                }
                else
                {
                    // Invalidating the computed columns makes them repaint, and the repaint runs
                    // CellPainting, which recalculates the touch time and totals of every visible
                    // row.
                    dgvTouchTimes.InvalidateColumn(dgvTouchTimes.Columns["TouchTime"].Index);
                    dgvTouchTimes.InvalidateColumn(dgvTouchTimes.Columns["TotalTimeDisplay"].Index);
                    dgvTouchTimes.InvalidateColumn(dgvTouchTimes.Columns["TotalTime"].Index);
                }
                // Totals are refreshed once the row has all three IDs and a quantity. They sum the
                // TotalTime values that CellPainting last wrote.
                if ((dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeProblemID"].Value != null)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeProblemID"].Value != DBNull.Value)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeServiceID"].Value != null)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeServiceID"].Value != DBNull.Value)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeComponentID"].Value != null)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["TouchTimeComponentID"].Value != DBNull.Value)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["Quantity"].Value != null)
                    && (dgvTouchTimes.Rows[e.RowIndex].Cells["Quantity"].Value != DBNull.Value)
                    )
                {
                    UpdateTouchTimeTotals();
                }
            }
        }

        /// <summary>
        /// The description, and the product code when product codes are shown, are copied to every
        /// quote line that shares the selected LineItemID, and then to the selected object itself,
        /// so all copies hold the same text.
        /// Nothing is saved here; UpdateLineItemDescriptions persists the text when Accept is
        /// clicked.
        /// </summary>
        private void CommitDescription()
        {
            //Change the description for all the rows with the the same LineID
            if (m_oLastSelected != null)
            {
                List<LineItemInformation> lines = m_oService.Quote.LineItems.FindAll(li => li.LineItemID == m_oLastSelected.LineItemID);
                foreach (LineItemInformation line in lines)
                {
                    line.Description = tbDescription.Text;
                    if (m_oConfig.ShowProductCodes)
                        line.ProductCode = tbProductCode.Text;
                }

                m_oLastSelected.Description = tbDescription.Text;
                if (m_oConfig.ShowProductCodes)
                    m_oLastSelected.ProductCode = tbProductCode.Text;
            }
        }


        private void dgvTouchTimes_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            // The whole check is skipped while AfterSelect changes the row filter.
            if(m_bSkipValidation)
            {
                return;
            }
            // The old error is cleared first so a corrected row can pass, because btnAccept_Click
            // refuses to save while any row has error text.
            dgvTouchTimes.Rows[e.RowIndex].ErrorText = null;  //Reset error text
            DataGridViewRow row = dgvTouchTimes.Rows[e.RowIndex];
            //Check for duplicate rows
            if (row.Cells["TouchTimeProblemID"].Value != null
                && row.Cells["TouchTimeProblemID"].Value != DBNull.Value
                && row.Cells["TouchTimeServiceID"].Value != null
                && row.Cells["TouchTimeServiceID"].Value != DBNull.Value
                && row.Cells["TouchTimeComponentID"].Value != null
                && row.Cells["TouchTimeComponentID"].Value != DBNull.Value
                && LastSelected != null)
            {
                // Combo values are stored as bytes, from the ByteID value member, so rows are
                // compared by unboxing each ID as a byte. A row that matches another row of the
                // grid on all three IDs is marked as a duplicate.
                foreach (DataGridViewRow rowTouchTime in dgvTouchTimes.Rows)
                {
                    if (rowTouchTime.Index != e.RowIndex)
                    {
                        if (rowTouchTime.Cells["TouchTimeProblemID"].Value != null
                            && rowTouchTime.Cells["TouchTimeProblemID"].Value != DBNull.Value
                            && rowTouchTime.Cells["TouchTimeServiceID"].Value != null
                            && rowTouchTime.Cells["TouchTimeServiceID"].Value != DBNull.Value
                            && rowTouchTime.Cells["TouchTimeComponentID"].Value != null
                            && rowTouchTime.Cells["TouchTimeComponentID"].Value != DBNull.Value
                            && ((byte)rowTouchTime.Cells["TouchTimeProblemID"].Value == (byte)row.Cells["TouchTimeProblemID"].Value
                            && (byte)rowTouchTime.Cells["TouchTimeServiceID"].Value == (byte)row.Cells["TouchTimeServiceID"].Value
                            && (byte)rowTouchTime.Cells["TouchTimeComponentID"].Value == (byte)row.Cells["TouchTimeComponentID"].Value))
                        {
                            row.ErrorText = "Touch Time problem, component, and service must be unique.";
                        }
                    }
                }
            }

            //Check to see if the new or edited row has a non-null value in required cells.
            if (row.ErrorText == null || row.ErrorText.Length == 0)
            {
                // Required fields are checked only when there is no duplicate error, and only the
                // first failure is reported. An ID of 0, the blank entry, counts as missing.
                if (row.Cells["TouchTimeProblemID"].Value == DBNull.Value || Convert.ToInt32(row.Cells["TouchTimeProblemID"].Value) == 0)
                {
                    row.ErrorText = "A problem is required";
                }
                else if (row.Cells["TouchTimeServiceID"].Value == DBNull.Value || Convert.ToInt32(row.Cells["TouchTimeServiceID"].Value) == 0)
                {
                    row.ErrorText = "A service is required";
                }
                else if (row.Cells["TouchTimeComponentID"].Value == DBNull.Value || Convert.ToInt32(row.Cells["TouchTimeComponentID"].Value) == 0)
                {
                    row.ErrorText = "A component is required";
                }
                else
                {
                    int iQty = 0;
                    // Quantity must parse as a whole number of at least 1. For example, "2" passes
                    // while "0", "1.5" and an empty cell fail.
                    if (row.Cells["Quantity"].Value == DBNull.Value || !int.TryParse(row.Cells["Quantity"].Value.ToString(), out iQty) || iQty < 1)
                    {
                        row.ErrorText = "Touch time quantity must be a positive integer.";
                    }
                }
            }
        }

        private void dgvInstallationCharges_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            // The quantity text is shown with the "N" format. Text that does not parse shows as
            // zero in that format.
            if (e.ColumnIndex == chQuantity.Index)
            {
                decimal Value;
                Value = 0;
                decimal.TryParse(e.Value.ToString(), out Value);
                e.Value = Value.ToString("N");
            }
        }

        private void dgvTouchTimes_CellEnter(object sender, DataGridViewCellEventArgs e)
        {
            // The current reason code is recorded when a cell with one is entered, so
            // CellValueChanged can restore it after a deleted code is chosen.
            if (e.RowIndex >= 0 && e.ColumnIndex >= 0 && dgvTouchTimes.Columns[e.ColumnIndex].Name == "ReasonCodeID"
                && dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != null && dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value != DBNull.Value)
            {
                m_iLastReasonCodeID = (int)dgvTouchTimes.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
            }
        }

        private void ServiceDetail_Load(object sender, EventArgs e)
        {
            // Installer and additional-charge data are loaded only when install line fields are on
            // and the tree has been built. Only Amount and Description stay visible in the charges
            // grid, and Amount is shown with two decimals.
            if (m_oConfig.ShowInstallLineFields)
            {
                if (tvLineItems.Nodes.Count > 0)
                {
                    m_oInstallers = m_oDa.GetAllInstallers();
                    cboActualInstaller.BindingContext = new BindingContext();
                    cboActualInstaller.DataSource = m_oInstallers;
                    cboActualInstaller.DisplayMember = "Name";
                    cboActualInstaller.ValueMember = "ID";

                    m_dtAdditionalCharges = m_oDa.GetLineItemAdditionalCharges(m_oService.Quote.QuoteID);
                    m_bsAdditionalCharges = new BindingSource();
                    dgvAdditionalCharges.AutoGenerateColumns = false;
                    m_bsAdditionalCharges.DataSource = m_dtAdditionalCharges;
                    dgvAdditionalCharges.DataSource = m_bsAdditionalCharges;
                    foreach (DataGridViewColumn column in dgvAdditionalCharges.Columns)
                    {
                        column.Visible = (column.Name == "Amount" || column.Name == "Description");
                    }
                    dgvAdditionalCharges.Columns["Amount"].DefaultCellStyle.Format = "F";

                    // Fill default values for the install line appointments.
                    foreach (TreeNode tnQuote in tvLineItems.Nodes[0].Nodes)
                    {
                        if (tnQuote.Text == "Install Lines")
                        {
                            foreach (TreeNode tn in tnQuote.Nodes)
                            {
                                if (tn.Tag != null && tn.Tag.GetType() == typeof(LineItemInformation))
                                {
                                    LineItemInformation oItem = (LineItemInformation)tn.Tag;

                                    if (oItem.ServiceType != null && oItem.ServiceType == AppointmentType.Install && oItem.Installable == Installable.Choice &&
                                        oItem.LineItemInstallLineModificationList != null && oItem.LineItemInstallLineModificationList.Count > 0)
                                    {
                                        foreach (LineItemInstallLineModification item in oItem.LineItemInstallLineModificationList)
                                        {
                                            // An empty quantity takes the line quantity, and an
                                            // empty charge takes the line's dealer price.
                                            if (item.Quantity == null)
                                            {
                                                item.Quantity = oItem.Quantity;
                                            }
                                            if (item.Charge == null)
                                            {
                                                item.Charge = oItem.DealerPrice;
                                            }
                                            // An appointment without an installer gets the
                                            // installer whose ID equals the line's planned
                                            // installer. It stays null when none matches, which
                                            // Accept then rejects.
                                            if (item.Installer == null)
                                            {
                                                foreach (Installer inst in m_oInstallers)
                                                {
                                                    if (inst.ID == oItem.PlannedInstallerID)
                                                    {
                                                        item.Installer = inst;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        private void txtActualOpenings_Leave(object sender, EventArgs e)
        {
            // Valid input is rewritten in "F" form and stored on the current appointment, for
            // example "12.5" becomes 12.50. Invalid input shows an error and puts back the
            // appointment's stored quantity, or 0.00 when it has none.
            decimal Value;
            Value = 0;
            if (decimal.TryParse(txtActualOpenings.Text, out Value))
            {
                txtActualOpenings.Text = Value.ToString("F");
                m_oApptInfo.Quantity = Convert.ToDecimal(txtActualOpenings.Text);
            }
            else
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseEnterAValidNumericValueForTheActualNumberOfOpenings, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                if (m_oApptInfo.Quantity != null)
                {
                    Value = (decimal)m_oApptInfo.Quantity;
                }
                else
                {
                    Value = 0;
                }
                txtActualOpenings.Text = Value.ToString("F");
            }
        }

        private void txtActualInstallCharge_Leave(object sender, EventArgs e)
        {
            // Same rule as the openings box, applied to the appointment's charge.
            decimal Value;
            Value = 0;
            if (decimal.TryParse(txtActualInstallCharge.Text, out Value))
            {
                txtActualInstallCharge.Text = Value.ToString("F");
                m_oApptInfo.Charge = Convert.ToDecimal(txtActualInstallCharge.Text);
            }
            else
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseEnterAValidNumericValueForTheActualInstallCharge, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                if (m_oApptInfo.Charge != null)
                {
                    Value = (decimal)m_oApptInfo.Charge;
                }
                else
                {
                    Value = 0;
                }

                txtActualInstallCharge.Text = Value.ToString("F");
            }
        }

        private void txtInstallationComments_Leave(object sender, EventArgs e)
        {
            // Comments are copied to the appointment when the box loses focus. Accept copies them
            // once more for the appointment on screen.
            m_oApptInfo.Comment = txtInstallationComments.Text;
        }

        private void cboActualInstaller_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Picking an installer stores it on the current appointment right away, and nothing is
            // stored while no appointment has been chosen yet.
            if (cboActualInstaller.SelectedIndex > -1)
            {
                if (m_oApptInfo != null)
                {
                    Installer inst = (Installer)cboActualInstaller.SelectedItem;
                    m_oApptInfo.Installer = inst;
                }
            }
        }

        private void cboAppointment_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The selected combo item is matched by AppointmentID to an appointment in the line's
            // own list, and that object becomes the one edited by the other controls.
            foreach (LineItemInstallLineModification appointment in LastSelected.LineItemInstallLineModificationList)
            {
                LineItemInstallLineModification iappt = (LineItemInstallLineModification)cboAppointment.SelectedItem;

                if (appointment.AppointmentID == iappt.AppointmentID)
                {
                    m_oApptInfo = appointment;
                    break;
                }
            }

            txtInstallationComments.Text = m_oApptInfo.Comment;
            // Convert.ToDecimal turns a null charge or quantity into 0, so an appointment with no
            // values shows 0.00.
            txtActualInstallCharge.Text = Convert.ToDecimal(m_oApptInfo.Charge).ToString("F");
            txtActualOpenings.Text = Convert.ToDecimal(m_oApptInfo.Quantity).ToString("F");

            // The installer shown is the appointment's own when it has one, otherwise the line's
            // planned installer, otherwise none.
            if (m_oApptInfo.Installer != null && m_oApptInfo.Installer.ID != Guid.Empty)
            {
                cboActualInstaller.SelectedValue = m_oApptInfo.Installer.ID;
            }
            else if (LastSelected.PlannedInstallerID != Guid.Empty)
            {
                cboActualInstaller.SelectedValue = LastSelected.PlannedInstallerID;
            }
            else
            {
                cboActualInstaller.SelectedIndex = -1;
            }

            // Only charges of this appointment and line are shown. For example, appointment 7 on a
            // line gives the filter AppointmentID = 7 AND LineItemID = 'guid text'.
            m_bsAdditionalCharges.Filter = "AppointmentID = " + m_oApptInfo.AppointmentID.ToString() + " AND LineItemID = '" + m_oApptInfo.LineItemID.ToString() + "'";
            dgvAdditionalCharges.DataSource = m_bsAdditionalCharges;
        }


        private void tsbAdd_Click(object sender, EventArgs e)
        {
            // A new charge row is stamped with the current appointment and line IDs so it matches
            // the active filter and stays visible.
            DataRow dr = m_dtAdditionalCharges.NewRow();
            dr["AppointmentID"] = m_oApptInfo.AppointmentID;
            dr["LineItemID"] = m_oApptInfo.LineItemID;
            m_dtAdditionalCharges.Rows.Add(dr);
            dgvAdditionalCharges.Focus();
            // The cursor moves to the Amount cell of the last grid row, where the new row appears.
            dgvAdditionalCharges.CurrentCell = dgvAdditionalCharges["Amount", dgvAdditionalCharges.Rows.Count - 1];
        }

        private void tsbDelete_Click(object sender, EventArgs e)
        {
            if (dgvAdditionalCharges.CurrentRow != null && dgvAdditionalCharges.CurrentRow.Index > -1)
            {
                // The current cell is cleared before the row is deleted, with the flag set so
                // Amount validation does not block the delete. The row is only marked deleted in
                // the table, and the save applies it.
                m_DeleteInProgress = true;
                int index = dgvAdditionalCharges.CurrentRow.Index;
                dgvAdditionalCharges.CurrentRow.Selected = false;
                dgvAdditionalCharges.CurrentCell = null;
                ((DataRowView)dgvAdditionalCharges.Rows[index].DataBoundItem).Row.Delete();
                m_DeleteInProgress = false;
            }
        }

        private void dgvAdditionalCharges_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            // Amount must parse as a decimal before the cell can be left. Invalid text shows a
            // message and cancels the move.
            if (dgvAdditionalCharges.Columns[e.ColumnIndex].Name == "Amount" && !m_DeleteInProgress)
            {
                decimal Value;
                Value = 0;
                if (!decimal.TryParse(e.FormattedValue.ToString(), out Value))
                {
                    MessageBox.Show(ResourceSchedulingResource.Strings.PleaseEnterAValidNumericValueForAmount, ResourceSchedulingResource.Strings.ResourceScheduling, System.Windows.Forms.MessageBoxButtons.OK);
                    e.Cancel = true;
                }
            }
        }

        private void tcTabContainer_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Rows with a cancellation reason get a tooltip on every cell, built from the hidden
            // CancelledBy, the short cancellation date and the cancellation notes.
            if (tcTabContainer.SelectedTab.Name == tpRelatedService.Name)
            {
                foreach (DataGridViewRow iRow in dgvRelatedService.Rows)
                {
                    if (iRow.Cells["CancellationReason"].Value != DBNull.Value && iRow.Cells["CancellationReason"].Value.ToString().Length > 0)
                    {
                        string sCancelledBy = "";
                        if (iRow.Cells["CancelledBy"].Value != DBNull.Value)
                        {
                            sCancelledBy = iRow.Cells["CancelledBy"].Value.ToString();
                        }
                        string CancellationDate = "";
                        if (iRow.Cells["CancellationDate"].Value != DBNull.Value)
                        {
                            DateTime dtCancelDate = Convert.ToDateTime(iRow.Cells["CancellationDate"].Value);
                            CancellationDate = dtCancelDate.ToShortDateString();
                        }
                        string sNote = "";
                        if (iRow.Cells["CancellationNotes"].Value != DBNull.Value)
                        {
                            sNote = iRow.Cells["CancellationNotes"].Value.ToString();
                        }
                        foreach (DataGridViewCell iCell in iRow.Cells)
                        {

                            // For example: "Cancelled by" followed by the user, "on" followed by
                            // the date, then the notes on a second line.
                            iCell.ToolTipText = "Cancelled by " + sCancelledBy + " on " + CancellationDate + " \r\n" + sNote;
                        }
                    }
                }
            }
            else if (tcTabContainer.SelectedTab.Name == tpQuoteNotes.Name && !m_QuoteNotesLoaded)
            {
                // Quote notes are read for this quote only on the first visit to the tab. The
                // control is initialized only when a non-empty note string comes back.
                if (m_oConfig.QuoteNoteConfigs != null)
                {
                    if (m_oConfig.QuoteNoteConfigs.Any(NoteConfig => NoteConfig.VisibleAtQuoteLevel))
                    {
                        Dictionary<Guid, string> oQuoteNoteColl;
                        oQuoteNoteColl = m_oDa.GetQuoteNotesForQuotes(new List<Guid> { m_oService.Quote.QuoteID });
                        if (oQuoteNoteColl.ContainsKey(m_oService.Quote.QuoteID))
                            if (!string.IsNullOrEmpty(oQuoteNoteColl[m_oService.Quote.QuoteID]))
                            {
                                m_oService.Quote.QuoteNotes = oQuoteNoteColl[m_oService.Quote.QuoteID];
                                clsQuotation HistoryQuote = m_oService.Quote.CreateCenterPointQuotation();
                                ctrlQuoteNotes.Initialize(HistoryQuote);
                            }
                    }
                }
                // The flag is set even when no notes were found, which lets Accept save whatever
                // the user enters in the empty control.
                m_QuoteNotesLoaded = true;
            }
        }
        

        private void chkCompleteAll_CheckedChanged(object sender, EventArgs e)
        {
            // Every row whose Complete cell is editable gets the new state. Rows with a read-only
            // cell keep their value.
            bool value = chkCompleteAll.CheckState == CheckState.Checked;

            foreach (DataGridViewRow iRow in dgvTouchTimes.Rows)
            {
                if(!iRow.Cells["Complete"].ReadOnly)
                iRow.Cells["Complete"].Value = value;
            }
            var cell = dgvTouchTimes.CurrentCell;
            //When a checkbox is clicked the current cell becomes dirty - the grid does not commit the change until something else happens (so focus is not lost).
            //So we need to set the current cell to null - then set it back to update the calculated fields
            try {
            dgvTouchTimes.EndEdit();
            dgvTouchTimes.CurrentCell = null;
            dgvTouchTimes.CurrentCell = cell;
            }
            catch
            {
                // If moving the current cell fails, the earlier cell is restored and selected
                // again so the grid keeps a current cell.
                dgvTouchTimes.CurrentCell = cell;
                dgvTouchTimes.CurrentCell.Selected = true;

            }
        }

        private void UpdateTouchTimeTotals()
        {
            // The total adds every row's TotalTime, while the remaining time adds only rows not
            // marked Complete. For example, rows of 90 (complete) and 30 give a total of 120 and a
            // remaining time of 30. DBNull cells count as 0.
            int iTotalTimeValue = 0;
            int iRemainingTimeValue = 0;
            foreach (DataGridViewRow iRow in dgvTouchTimes.Rows)
            {
                int iTotalTime = 0;
                int iTime = 0;

                if (iRow.Cells["TotalTime"].Value != DBNull.Value)
                {
                    iTotalTime = Convert.ToInt32(iRow.Cells["TotalTime"].Value);
                }
                if (iRow.Cells["TouchTime"].Value != DBNull.Value)
                {
                    iTime = Convert.ToInt32(iRow.Cells["TouchTime"].Value);
                }
                
                    iTotalTimeValue = iTotalTimeValue + iTotalTime;
                
                if(iRow.Cells["Complete"].Value == DBNull.Value || Convert.ToBoolean(iRow.Cells["Complete"].Value) != true )
                {
                    iRemainingTimeValue = iRemainingTimeValue + iTotalTime;
                }

            }
            
            txtTotalTime.Text = iTotalTimeValue.ToString();
            txtRemainingTime.Text = iRemainingTimeValue.ToString();
        }

        private void dgvTouchTimes_CurrentCellDirtyStateChanged(object sender, EventArgs e)
        {
            

            // Committing a dirty cell immediately makes check box and combo changes raise
            // CellValueChanged at once, so totals and filters update without leaving the cell.
            if (dgvTouchTimes.IsCurrentCellDirty)
            {
                dgvTouchTimes.CommitEdit(DataGridViewDataErrorContexts.Commit);
            }
        }

        /// <summary>
        /// Builds the controls, columns and event wiring, and applies the resource-based layout.
        /// The constructor depends on the control names here, and the grid handlers depend on the
        /// column names.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ServiceDetail));
            this.toolStripContainer1 = new System.Windows.Forms.ToolStripContainer();
            this.dgvAdditionalCharges = new System.Windows.Forms.DataGridView();
            this.toolStrip2 = new System.Windows.Forms.ToolStrip();
            this.tsbAdd = new System.Windows.Forms.ToolStripButton();
            this.tsbDelete = new System.Windows.Forms.ToolStripButton();
            this.tcTabContainer = new System.Windows.Forms.TabControl();
            this.tpDetails = new System.Windows.Forms.TabPage();
            this.label1 = new System.Windows.Forms.Label();
            this.dtpShipDate = new System.Windows.Forms.DateTimePicker();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.splitPnlDetails = new System.Windows.Forms.SplitContainer();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.tbDescription = new System.Windows.Forms.RichTextBox();
            this.splitPnlMoreDetails = new System.Windows.Forms.SplitContainer();
            this.gbxProductCode = new System.Windows.Forms.GroupBox();
            this.tbProductCode = new System.Windows.Forms.RichTextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.gbxWeight = new System.Windows.Forms.GroupBox();
            this.txtProductWeight = new System.Windows.Forms.TextBox();
            this.gbxLineQty = new System.Windows.Forms.GroupBox();
            this.txtLineQty = new System.Windows.Forms.TextBox();
            this.gbxMfgStatus = new System.Windows.Forms.GroupBox();
            this.txtMfgStatus = new System.Windows.Forms.TextBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.tvLineItems = new System.Windows.Forms.TreeView();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.tcLower = new System.Windows.Forms.TabControl();
            this.tpTouchTimes = new System.Windows.Forms.TabPage();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.lblTotalTime = new System.Windows.Forms.Label();
            this.txtTotalTime = new System.Windows.Forms.TextBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.lblRemainingTime = new System.Windows.Forms.Label();
            this.txtRemainingTime = new System.Windows.Forms.TextBox();
            this.chkCompleteAll = new System.Windows.Forms.CheckBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.dgvTouchTimes = new System.Windows.Forms.DataGridView();
            this.tpInstallationCharges = new System.Windows.Forms.TabPage();
            this.dgvInstallationCharges = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLineItemID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chCharge = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chCategoryName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpInstallation = new System.Windows.Forms.TabPage();
            this.cboAppointment = new System.Windows.Forms.ComboBox();
            this.label9 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.txtInstallationComments = new System.Windows.Forms.TextBox();
            this.cboActualInstaller = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.txtActualInstallCharge = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txtPlannedInstaller = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.txtActualOpenings = new System.Windows.Forms.TextBox();
            this.txtPlannedInstallCharge = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.txtPlannedOpenings = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.tpHeldItems = new System.Windows.Forms.TabPage();
            this.dgvHeldItems = new System.Windows.Forms.DataGridView();
            this.columnHeldItemsLineNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn15 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.columnTiedToRetention = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.columnHeldItemsStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn13 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn14 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tpLineNotes = new System.Windows.Forms.TabPage();
            this.rhLineNotes = new System.Windows.Forms.RichTextBox();
            this.tpRelatedService = new System.Windows.Forms.TabPage();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.dgvRelatedService = new System.Windows.Forms.DataGridView();
            this.tpQuoteNotes = new System.Windows.Forms.TabPage();
            this.ctrlQuoteNotes = new WeltaRia.NotesControl();
            this.Amount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Description = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LineItemAdditionalChargeID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.QuoteID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.AppointmentID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LineItemID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAdditionalCharges)).BeginInit();
            this.toolStrip2.SuspendLayout();
            this.tcTabContainer.SuspendLayout();
            this.tpDetails.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).BeginInit();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDetails)).BeginInit();
            this.splitPnlDetails.Panel1.SuspendLayout();
            this.splitPnlDetails.Panel2.SuspendLayout();
            this.splitPnlDetails.SuspendLayout();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMoreDetails)).BeginInit();
            this.splitPnlMoreDetails.Panel1.SuspendLayout();
            this.splitPnlMoreDetails.Panel2.SuspendLayout();
            this.splitPnlMoreDetails.SuspendLayout();
            this.gbxProductCode.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.gbxWeight.SuspendLayout();
            this.gbxLineQty.SuspendLayout();
            this.gbxMfgStatus.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.tcLower.SuspendLayout();
            this.tpTouchTimes.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel4.SuspendLayout();
            this.panel3.SuspendLayout();
            this.panel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).BeginInit();
            this.tpInstallationCharges.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvInstallationCharges)).BeginInit();
            this.tpInstallation.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.tpHeldItems.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvHeldItems)).BeginInit();
            this.tpLineNotes.SuspendLayout();
            this.tpRelatedService.SuspendLayout();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvRelatedService)).BeginInit();
            this.tpQuoteNotes.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripContainer1
            // 
            resources.ApplyResources(this.toolStripContainer1, "toolStripContainer1");
            // 
            // toolStripContainer1.ContentPanel
            // 
            this.toolStripContainer1.ContentPanel.Controls.Add(this.dgvAdditionalCharges);
            resources.ApplyResources(this.toolStripContainer1.ContentPanel, "toolStripContainer1.ContentPanel");
            this.toolStripContainer1.Name = "toolStripContainer1";
            // 
            // toolStripContainer1.TopToolStripPanel
            // 
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.toolStrip2);
            // 
            // dgvAdditionalCharges
            // 
            this.dgvAdditionalCharges.AllowUserToAddRows = false;
            this.dgvAdditionalCharges.AllowUserToDeleteRows = false;
            this.dgvAdditionalCharges.AllowUserToResizeRows = false;
            this.dgvAdditionalCharges.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvAdditionalCharges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvAdditionalCharges.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Amount,
            this.Description,
            this.LineItemAdditionalChargeID,
            this.QuoteID,
            this.AppointmentID,
            this.LineItemID});
            resources.ApplyResources(this.dgvAdditionalCharges, "dgvAdditionalCharges");
            this.dgvAdditionalCharges.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter;
            this.dgvAdditionalCharges.Name = "dgvAdditionalCharges";
            this.dgvAdditionalCharges.RowHeadersVisible = false;
            this.dgvAdditionalCharges.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvAdditionalCharges_CellValidating);
            // 
            // toolStrip2
            // 
            resources.ApplyResources(this.toolStrip2, "toolStrip2");
            this.toolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip2.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAdd,
            this.tsbDelete});
            this.toolStrip2.Name = "toolStrip2";
            this.toolStrip2.Stretch = true;
            // 
            // tsbAdd
            // 
            this.tsbAdd.Image = global::ResourceScheduling.Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbAdd, "tsbAdd");
            this.tsbAdd.Name = "tsbAdd";
            this.tsbAdd.Click += new System.EventHandler(this.tsbAdd_Click);
            // 
            // tsbDelete
            // 
            this.tsbDelete.Image = global::ResourceScheduling.Properties.Resources.XPDelete;
            resources.ApplyResources(this.tsbDelete, "tsbDelete");
            this.tsbDelete.Name = "tsbDelete";
            this.tsbDelete.Click += new System.EventHandler(this.tsbDelete_Click);
            // 
            // tcTabContainer
            // 
            resources.ApplyResources(this.tcTabContainer, "tcTabContainer");
            this.tcTabContainer.Controls.Add(this.tpDetails);
            this.tcTabContainer.Controls.Add(this.tpRelatedService);
            this.tcTabContainer.Controls.Add(this.tpQuoteNotes);
            this.tcTabContainer.Name = "tcTabContainer";
            this.tcTabContainer.SelectedIndex = 0;
            this.tcTabContainer.SelectedIndexChanged += new System.EventHandler(this.tcTabContainer_SelectedIndexChanged);
            this.tcTabContainer.Selected += new System.Windows.Forms.TabControlEventHandler(this.tcTabContainer_Selected);
            // 
            // tpDetails
            // 
            resources.ApplyResources(this.tpDetails, "tpDetails");
            this.tpDetails.BackColor = System.Drawing.SystemColors.Window;
            this.tpDetails.Controls.Add(this.label1);
            this.tpDetails.Controls.Add(this.dtpShipDate);
            this.tpDetails.Controls.Add(this.splitContainer1);
            this.tpDetails.Name = "tpDetails";
            this.tpDetails.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // dtpShipDate
            // 
            resources.ApplyResources(this.dtpShipDate, "dtpShipDate");
            this.dtpShipDate.Name = "dtpShipDate";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Panel1.Controls.Add(this.splitContainer3);
            this.splitContainer1.Panel2.Controls.Add(this.tcLower);
            // 
            // splitContainer3
            // 
            resources.ApplyResources(this.splitContainer3, "splitContainer3");
            this.splitContainer3.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitContainer3.Name = "splitContainer3";
            // 
            // splitContainer3.Panel1
            // 
            this.splitContainer3.Panel1.Controls.Add(this.groupBox2);
            // 
            // splitContainer3.Panel2
            // 
            this.splitContainer3.Panel2.Controls.Add(this.splitPnlDetails);
            // 
            // splitPnlDetails
            // 
            resources.ApplyResources(this.splitPnlDetails, "splitPnlDetails");
            this.splitPnlDetails.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlDetails.Name = "splitPnlDetails";
            // 
            // splitPnlDetails.Panel1
            // 
            this.splitPnlDetails.Panel1.Controls.Add(this.groupBox1);
            // 
            // splitPnlDetails.Panel2
            // 
            this.splitPnlDetails.Panel2.Controls.Add(this.splitPnlMoreDetails);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.tbDescription);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // tbDescription
            // 
            this.tbDescription.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.tbDescription, "tbDescription");
            this.tbDescription.Name = "tbDescription";
            this.tbDescription.ReadOnly = true;
            // 
            // splitPnlMoreDetails
            // 
            resources.ApplyResources(this.splitPnlMoreDetails, "splitPnlMoreDetails");
            this.splitPnlMoreDetails.Name = "splitPnlMoreDetails";
            // 
            // splitPnlMoreDetails.Panel1
            // 
            this.splitPnlMoreDetails.Panel1.Controls.Add(this.gbxProductCode);
            // 
            // splitPnlMoreDetails.Panel2
            // 
            this.splitPnlMoreDetails.Panel2.Controls.Add(this.tableLayoutPanel1);
            // 
            // gbxProductCode
            // 
            this.gbxProductCode.Controls.Add(this.tbProductCode);
            resources.ApplyResources(this.gbxProductCode, "gbxProductCode");
            this.gbxProductCode.Name = "gbxProductCode";
            this.gbxProductCode.TabStop = false;
            // 
            // tbProductCode
            // 
            this.tbProductCode.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.tbProductCode, "tbProductCode");
            this.tbProductCode.Name = "tbProductCode";
            this.tbProductCode.ReadOnly = true;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.gbxWeight, 2, 0);
            this.tableLayoutPanel1.Controls.Add(this.gbxLineQty, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.gbxMfgStatus, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // gbxWeight
            // 
            this.gbxWeight.Controls.Add(this.txtProductWeight);
            resources.ApplyResources(this.gbxWeight, "gbxWeight");
            this.gbxWeight.Name = "gbxWeight";
            this.gbxWeight.TabStop = false;
            // 
            // txtProductWeight
            // 
            resources.ApplyResources(this.txtProductWeight, "txtProductWeight");
            this.txtProductWeight.Name = "txtProductWeight";
            this.txtProductWeight.ReadOnly = true;
            // 
            // gbxLineQty
            // 
            this.gbxLineQty.Controls.Add(this.txtLineQty);
            resources.ApplyResources(this.gbxLineQty, "gbxLineQty");
            this.gbxLineQty.Name = "gbxLineQty";
            this.gbxLineQty.TabStop = false;
            // 
            // txtLineQty
            // 
            resources.ApplyResources(this.txtLineQty, "txtLineQty");
            this.txtLineQty.Name = "txtLineQty";
            this.txtLineQty.ReadOnly = true;
            // 
            // gbxMfgStatus
            // 
            this.gbxMfgStatus.Controls.Add(this.txtMfgStatus);
            resources.ApplyResources(this.gbxMfgStatus, "gbxMfgStatus");
            this.gbxMfgStatus.Name = "gbxMfgStatus";
            this.gbxMfgStatus.TabStop = false;
            // 
            // txtMfgStatus
            // 
            resources.ApplyResources(this.txtMfgStatus, "txtMfgStatus");
            this.txtMfgStatus.Name = "txtMfgStatus";
            this.txtMfgStatus.ReadOnly = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.tvLineItems);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // tvLineItems
            // 
            this.tvLineItems.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.tvLineItems, "tvLineItems");
            this.tvLineItems.FullRowSelect = true;
            this.tvLineItems.HideSelection = false;
            this.tvLineItems.Name = "tvLineItems";
            this.tvLineItems.ShowPlusMinus = false;
            this.tvLineItems.ShowRootLines = false;
            this.tvLineItems.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvLineItems_AfterSelect);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // tcLower
            // 
            resources.ApplyResources(this.tcLower, "tcLower");
            this.tcLower.Controls.Add(this.tpTouchTimes);
            this.tcLower.Controls.Add(this.tpInstallationCharges);
            this.tcLower.Controls.Add(this.tpInstallation);
            this.tcLower.Controls.Add(this.tpHeldItems);
            this.tcLower.Controls.Add(this.tpLineNotes);
            this.tcLower.Name = "tcLower";
            this.tcLower.SelectedIndex = 0;
            // 
            // tpTouchTimes
            // 
            resources.ApplyResources(this.tpTouchTimes, "tpTouchTimes");
            this.tpTouchTimes.Controls.Add(this.panel2);
            this.tpTouchTimes.Controls.Add(this.panel1);
            this.tpTouchTimes.Name = "tpTouchTimes";
            this.tpTouchTimes.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel4);
            this.panel2.Controls.Add(this.panel3);
            this.panel2.Controls.Add(this.chkCompleteAll);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.lblTotalTime);
            this.panel4.Controls.Add(this.txtTotalTime);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // lblTotalTime
            // 
            resources.ApplyResources(this.lblTotalTime, "lblTotalTime");
            this.lblTotalTime.Name = "lblTotalTime";
            // 
            // txtTotalTime
            // 
            resources.ApplyResources(this.txtTotalTime, "txtTotalTime");
            this.txtTotalTime.Name = "txtTotalTime";
            this.txtTotalTime.ReadOnly = true;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.lblRemainingTime);
            this.panel3.Controls.Add(this.txtRemainingTime);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // lblRemainingTime
            // 
            resources.ApplyResources(this.lblRemainingTime, "lblRemainingTime");
            this.lblRemainingTime.Name = "lblRemainingTime";
            // 
            // txtRemainingTime
            // 
            resources.ApplyResources(this.txtRemainingTime, "txtRemainingTime");
            this.txtRemainingTime.Name = "txtRemainingTime";
            this.txtRemainingTime.ReadOnly = true;
            // 
            // chkCompleteAll
            // 
            resources.ApplyResources(this.chkCompleteAll, "chkCompleteAll");
            this.chkCompleteAll.Name = "chkCompleteAll";
            this.chkCompleteAll.UseVisualStyleBackColor = true;
            this.chkCompleteAll.CheckedChanged += new System.EventHandler(this.chkCompleteAll_CheckedChanged);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.dgvTouchTimes);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // dgvTouchTimes
            // 
            this.dgvTouchTimes.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvTouchTimes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this.dgvTouchTimes, "dgvTouchTimes");
            this.dgvTouchTimes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this.dgvTouchTimes.Name = "dgvTouchTimes";
            this.dgvTouchTimes.RowHeadersVisible = false;
            this.dgvTouchTimes.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders;
            this.dgvTouchTimes.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvTouchTimes_CellBeginEdit);
            this.dgvTouchTimes.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTouchTimes_CellEndEdit);
            this.dgvTouchTimes.CellEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTouchTimes_CellEnter);
            this.dgvTouchTimes.CellPainting += new System.Windows.Forms.DataGridViewCellPaintingEventHandler(this.dgvTouchTimes_CellPainting);
            this.dgvTouchTimes.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvTouchTimes_CellValueChanged);
            this.dgvTouchTimes.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvTouchTimes_CurrentCellDirtyStateChanged);
            this.dgvTouchTimes.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvTouchTimes_DataError);
            this.dgvTouchTimes.DefaultValuesNeeded += new System.Windows.Forms.DataGridViewRowEventHandler(this.dgvTouchTimes_DefaultValuesNeeded);
            this.dgvTouchTimes.RowValidating += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvTouchTimes_RowValidating);
            // 
            // tpInstallationCharges
            // 
            resources.ApplyResources(this.tpInstallationCharges, "tpInstallationCharges");
            this.tpInstallationCharges.Controls.Add(this.dgvInstallationCharges);
            this.tpInstallationCharges.Name = "tpInstallationCharges";
            this.tpInstallationCharges.UseVisualStyleBackColor = true;
            // 
            // dgvInstallationCharges
            // 
            this.dgvInstallationCharges.AllowUserToAddRows = false;
            this.dgvInstallationCharges.AllowUserToDeleteRows = false;
            this.dgvInstallationCharges.AllowUserToResizeRows = false;
            this.dgvInstallationCharges.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvInstallationCharges.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dgvInstallationCharges.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvInstallationCharges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvInstallationCharges.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chLineItemID,
            this.chCharge,
            this.chCategoryName,
            this.chQuantity});
            resources.ApplyResources(this.dgvInstallationCharges, "dgvInstallationCharges");
            this.dgvInstallationCharges.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this.dgvInstallationCharges.MultiSelect = false;
            this.dgvInstallationCharges.Name = "dgvInstallationCharges";
            this.dgvInstallationCharges.ReadOnly = true;
            this.dgvInstallationCharges.RowHeadersVisible = false;
            this.dgvInstallationCharges.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders;
            this.dgvInstallationCharges.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvInstallationCharges.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvInstallationCharges_CellFormatting);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "LineItemID";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.DataPropertyName = "CategoryName";
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.DataPropertyName = "ChargeName";
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn4.DataPropertyName = "Type";
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            this.dataGridViewTextBoxColumn4.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn5.DataPropertyName = "Quantity";
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            this.dataGridViewTextBoxColumn5.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn6
            // 
            this.dataGridViewTextBoxColumn6.DataPropertyName = "Name";
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            this.dataGridViewTextBoxColumn6.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn7
            // 
            this.dataGridViewTextBoxColumn7.DataPropertyName = "Name";
            resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            this.dataGridViewTextBoxColumn7.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn8
            // 
            this.dataGridViewTextBoxColumn8.DataPropertyName = "TiedToRetention";
            resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            this.dataGridViewTextBoxColumn8.ReadOnly = true;
            // 
            // chLineItemID
            // 
            this.chLineItemID.DataPropertyName = "LineItemID";
            resources.ApplyResources(this.chLineItemID, "chLineItemID");
            this.chLineItemID.Name = "chLineItemID";
            this.chLineItemID.ReadOnly = true;
            // 
            // chCharge
            // 
            this.chCharge.DataPropertyName = "ChargeName";
            resources.ApplyResources(this.chCharge, "chCharge");
            this.chCharge.Name = "chCharge";
            this.chCharge.ReadOnly = true;
            // 
            // chCategoryName
            // 
            this.chCategoryName.DataPropertyName = "CategoryName";
            resources.ApplyResources(this.chCategoryName, "chCategoryName");
            this.chCategoryName.Name = "chCategoryName";
            this.chCategoryName.ReadOnly = true;
            // 
            // chQuantity
            // 
            this.chQuantity.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.chQuantity.DataPropertyName = "Quantity";
            resources.ApplyResources(this.chQuantity, "chQuantity");
            this.chQuantity.Name = "chQuantity";
            this.chQuantity.ReadOnly = true;
            // 
            // tpInstallation
            // 
            resources.ApplyResources(this.tpInstallation, "tpInstallation");
            this.tpInstallation.Controls.Add(this.cboAppointment);
            this.tpInstallation.Controls.Add(this.label9);
            this.tpInstallation.Controls.Add(this.groupBox3);
            this.tpInstallation.Controls.Add(this.label8);
            this.tpInstallation.Controls.Add(this.txtInstallationComments);
            this.tpInstallation.Controls.Add(this.cboActualInstaller);
            this.tpInstallation.Controls.Add(this.label7);
            this.tpInstallation.Controls.Add(this.label6);
            this.tpInstallation.Controls.Add(this.txtActualInstallCharge);
            this.tpInstallation.Controls.Add(this.label5);
            this.tpInstallation.Controls.Add(this.txtPlannedInstaller);
            this.tpInstallation.Controls.Add(this.label4);
            this.tpInstallation.Controls.Add(this.txtActualOpenings);
            this.tpInstallation.Controls.Add(this.txtPlannedInstallCharge);
            this.tpInstallation.Controls.Add(this.label3);
            this.tpInstallation.Controls.Add(this.txtPlannedOpenings);
            this.tpInstallation.Controls.Add(this.label2);
            this.tpInstallation.Name = "tpInstallation";
            this.tpInstallation.UseVisualStyleBackColor = true;
            // 
            // cboAppointment
            // 
            this.cboAppointment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboAppointment.FormattingEnabled = true;
            resources.ApplyResources(this.cboAppointment, "cboAppointment");
            this.cboAppointment.Name = "cboAppointment";
            this.cboAppointment.SelectedIndexChanged += new System.EventHandler(this.cboAppointment_SelectedIndexChanged);
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.toolStripContainer1);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // txtInstallationComments
            // 
            resources.ApplyResources(this.txtInstallationComments, "txtInstallationComments");
            this.txtInstallationComments.Name = "txtInstallationComments";
            this.txtInstallationComments.Leave += new System.EventHandler(this.txtInstallationComments_Leave);
            // 
            // cboActualInstaller
            // 
            this.cboActualInstaller.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboActualInstaller.FormattingEnabled = true;
            resources.ApplyResources(this.cboActualInstaller, "cboActualInstaller");
            this.cboActualInstaller.Name = "cboActualInstaller";
            this.cboActualInstaller.SelectedIndexChanged += new System.EventHandler(this.cboActualInstaller_SelectedIndexChanged);
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // txtActualInstallCharge
            // 
            resources.ApplyResources(this.txtActualInstallCharge, "txtActualInstallCharge");
            this.txtActualInstallCharge.Name = "txtActualInstallCharge";
            this.txtActualInstallCharge.Leave += new System.EventHandler(this.txtActualInstallCharge_Leave);
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // txtPlannedInstaller
            // 
            resources.ApplyResources(this.txtPlannedInstaller, "txtPlannedInstaller");
            this.txtPlannedInstaller.Name = "txtPlannedInstaller";
            this.txtPlannedInstaller.ReadOnly = true;
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // txtActualOpenings
            // 
            resources.ApplyResources(this.txtActualOpenings, "txtActualOpenings");
            this.txtActualOpenings.Name = "txtActualOpenings";
            this.txtActualOpenings.Leave += new System.EventHandler(this.txtActualOpenings_Leave);
            // 
            // txtPlannedInstallCharge
            // 
            resources.ApplyResources(this.txtPlannedInstallCharge, "txtPlannedInstallCharge");
            this.txtPlannedInstallCharge.Name = "txtPlannedInstallCharge";
            this.txtPlannedInstallCharge.ReadOnly = true;
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // txtPlannedOpenings
            // 
            resources.ApplyResources(this.txtPlannedOpenings, "txtPlannedOpenings");
            this.txtPlannedOpenings.Name = "txtPlannedOpenings";
            this.txtPlannedOpenings.ReadOnly = true;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // tpHeldItems
            // 
            resources.ApplyResources(this.tpHeldItems, "tpHeldItems");
            this.tpHeldItems.Controls.Add(this.dgvHeldItems);
            this.tpHeldItems.Name = "tpHeldItems";
            this.tpHeldItems.UseVisualStyleBackColor = true;
            // 
            // dgvHeldItems
            // 
            this.dgvHeldItems.AllowUserToAddRows = false;
            this.dgvHeldItems.AllowUserToDeleteRows = false;
            this.dgvHeldItems.AllowUserToResizeRows = false;
            this.dgvHeldItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvHeldItems.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvHeldItems.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dgvHeldItems.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvHeldItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvHeldItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.columnHeldItemsLineNumber,
            this.dataGridViewTextBoxColumn7,
            this.columnTiedToRetention,
            this.columnHeldItemsStatus});
            resources.ApplyResources(this.dgvHeldItems, "dgvHeldItems");
            this.dgvHeldItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke;
            this.dgvHeldItems.MultiSelect = false;
            this.dgvHeldItems.Name = "dgvHeldItems";
            this.dgvHeldItems.ReadOnly = true;
            this.dgvHeldItems.RowHeadersVisible = false;
            this.dgvHeldItems.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders;
            this.dgvHeldItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // columnHeldItemsLineNumber
            // 
            this.columnHeldItemsLineNumber.DataPropertyName = "LineNumber";
            resources.ApplyResources(this.columnHeldItemsLineNumber, "columnHeldItemsLineNumber");
            this.columnHeldItemsLineNumber.Name = "columnHeldItemsLineNumber";
            this.columnHeldItemsLineNumber.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn15
            // 
            this.dataGridViewTextBoxColumn15.DataPropertyName = "LineItemID";
            resources.ApplyResources(this.dataGridViewTextBoxColumn15, "dataGridViewTextBoxColumn15");
            this.dataGridViewTextBoxColumn15.Name = "dataGridViewTextBoxColumn15";
            // 
            // columnTiedToRetention
            // 
            this.columnTiedToRetention.DataPropertyName = "TiedToRetention";
            resources.ApplyResources(this.columnTiedToRetention, "columnTiedToRetention");
            this.columnTiedToRetention.Name = "columnTiedToRetention";
            this.columnTiedToRetention.ReadOnly = true;
            // 
            // columnHeldItemsStatus
            // 
            this.columnHeldItemsStatus.DataPropertyName = "StatusName";
            resources.ApplyResources(this.columnHeldItemsStatus, "columnHeldItemsStatus");
            this.columnHeldItemsStatus.Name = "columnHeldItemsStatus";
            this.columnHeldItemsStatus.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn9
            // 
            this.dataGridViewTextBoxColumn9.DataPropertyName = "Amount";
            resources.ApplyResources(this.dataGridViewTextBoxColumn9, "dataGridViewTextBoxColumn9");
            this.dataGridViewTextBoxColumn9.MaxInputLength = 22;
            this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
            // 
            // dataGridViewTextBoxColumn10
            // 
            this.dataGridViewTextBoxColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn10.DataPropertyName = "Amount";
            resources.ApplyResources(this.dataGridViewTextBoxColumn10, "dataGridViewTextBoxColumn10");
            this.dataGridViewTextBoxColumn10.MaxInputLength = 22;
            this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
            // 
            // dataGridViewTextBoxColumn11
            // 
            this.dataGridViewTextBoxColumn11.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn11.DataPropertyName = "Description";
            resources.ApplyResources(this.dataGridViewTextBoxColumn11, "dataGridViewTextBoxColumn11");
            this.dataGridViewTextBoxColumn11.MaxInputLength = 1000;
            this.dataGridViewTextBoxColumn11.Name = "dataGridViewTextBoxColumn11";
            // 
            // dataGridViewTextBoxColumn12
            // 
            this.dataGridViewTextBoxColumn12.DataPropertyName = "LineItemAdditionalChargeID";
            resources.ApplyResources(this.dataGridViewTextBoxColumn12, "dataGridViewTextBoxColumn12");
            this.dataGridViewTextBoxColumn12.Name = "dataGridViewTextBoxColumn12";
            // 
            // dataGridViewTextBoxColumn13
            // 
            this.dataGridViewTextBoxColumn13.DataPropertyName = "QuoteID";
            resources.ApplyResources(this.dataGridViewTextBoxColumn13, "dataGridViewTextBoxColumn13");
            this.dataGridViewTextBoxColumn13.Name = "dataGridViewTextBoxColumn13";
            // 
            // dataGridViewTextBoxColumn14
            // 
            this.dataGridViewTextBoxColumn14.DataPropertyName = "AppointmentID";
            resources.ApplyResources(this.dataGridViewTextBoxColumn14, "dataGridViewTextBoxColumn14");
            this.dataGridViewTextBoxColumn14.Name = "dataGridViewTextBoxColumn14";
            // 
            // tpLineNotes
            // 
            resources.ApplyResources(this.tpLineNotes, "tpLineNotes");
            this.tpLineNotes.Controls.Add(this.rhLineNotes);
            this.tpLineNotes.Name = "tpLineNotes";
            this.tpLineNotes.UseVisualStyleBackColor = true;
            // 
            // rhLineNotes
            // 
            this.rhLineNotes.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.rhLineNotes, "rhLineNotes");
            this.rhLineNotes.Name = "rhLineNotes";
            this.rhLineNotes.ReadOnly = true;
            // 
            // tpRelatedService
            // 
            resources.ApplyResources(this.tpRelatedService, "tpRelatedService");
            this.tpRelatedService.Controls.Add(this.groupBox4);
            this.tpRelatedService.Name = "tpRelatedService";
            this.tpRelatedService.UseVisualStyleBackColor = true;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.dgvRelatedService);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // dgvRelatedService
            // 
            this.dgvRelatedService.AllowUserToAddRows = false;
            this.dgvRelatedService.AllowUserToDeleteRows = false;
            this.dgvRelatedService.AllowUserToOrderColumns = true;
            this.dgvRelatedService.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvRelatedService.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells;
            this.dgvRelatedService.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvRelatedService.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.dgvRelatedService.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None;
            this.dgvRelatedService.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            resources.ApplyResources(this.dgvRelatedService, "dgvRelatedService");
            this.dgvRelatedService.GridColor = System.Drawing.SystemColors.Window;
            this.dgvRelatedService.Name = "dgvRelatedService";
            this.dgvRelatedService.ReadOnly = true;
            this.dgvRelatedService.RowHeadersVisible = false;
            this.dgvRelatedService.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // tpQuoteNotes
            // 
            resources.ApplyResources(this.tpQuoteNotes, "tpQuoteNotes");
            this.tpQuoteNotes.Controls.Add(this.ctrlQuoteNotes);
            this.tpQuoteNotes.Name = "tpQuoteNotes";
            this.tpQuoteNotes.UseVisualStyleBackColor = true;
            // 
            // ctrlQuoteNotes
            // 
            this.ctrlQuoteNotes.NoteLocation = ZALDETIA.CommonLibrary.QuoteNoteControlLocation.Body;
            resources.ApplyResources(this.ctrlQuoteNotes, "ctrlQuoteNotes");
            this.ctrlQuoteNotes.Name = "ctrlQuoteNotes";
            // 
            // Amount
            // 
            this.Amount.DataPropertyName = "Amount";
            resources.ApplyResources(this.Amount, "Amount");
            this.Amount.MaxInputLength = 22;
            this.Amount.Name = "Amount";
            // 
            // Description
            // 
            this.Description.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.Description.DataPropertyName = "Description";
            resources.ApplyResources(this.Description, "Description");
            this.Description.MaxInputLength = 1000;
            this.Description.Name = "Description";
            // 
            // LineItemAdditionalChargeID
            // 
            this.LineItemAdditionalChargeID.DataPropertyName = "LineItemAdditionalChargeID";
            resources.ApplyResources(this.LineItemAdditionalChargeID, "LineItemAdditionalChargeID");
            this.LineItemAdditionalChargeID.Name = "LineItemAdditionalChargeID";
            // 
            // QuoteID
            // 
            this.QuoteID.DataPropertyName = "QuoteID";
            resources.ApplyResources(this.QuoteID, "QuoteID");
            this.QuoteID.Name = "QuoteID";
            // 
            // AppointmentID
            // 
            this.AppointmentID.DataPropertyName = "AppointmentID";
            resources.ApplyResources(this.AppointmentID, "AppointmentID");
            this.AppointmentID.Name = "AppointmentID";
            // 
            // LineItemID
            // 
            this.LineItemID.DataPropertyName = "LineItemID";
            resources.ApplyResources(this.LineItemID, "LineItemID");
            this.LineItemID.Name = "LineItemID";
            // 
            // ServiceDetail
            // 
            resources.ApplyResources(this, "$this");
            this.AcceptButton = this.btnAccept;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.tcTabContainer);
            this.Name = "ServiceDetail";
            this.Load += new System.EventHandler(this.ServiceDetail_Load);
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAdditionalCharges)).EndInit();
            this.toolStrip2.ResumeLayout(false);
            this.toolStrip2.PerformLayout();
            this.tcTabContainer.ResumeLayout(false);
            this.tpDetails.ResumeLayout(false);
            this.tpDetails.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).EndInit();
            this.splitContainer3.ResumeLayout(false);
            this.splitPnlDetails.Panel1.ResumeLayout(false);
            this.splitPnlDetails.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDetails)).EndInit();
            this.splitPnlDetails.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.splitPnlMoreDetails.Panel1.ResumeLayout(false);
            this.splitPnlMoreDetails.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMoreDetails)).EndInit();
            this.splitPnlMoreDetails.ResumeLayout(false);
            this.gbxProductCode.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.gbxWeight.ResumeLayout(false);
            this.gbxWeight.PerformLayout();
            this.gbxLineQty.ResumeLayout(false);
            this.gbxLineQty.PerformLayout();
            this.gbxMfgStatus.ResumeLayout(false);
            this.gbxMfgStatus.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.tcLower.ResumeLayout(false);
            this.tpTouchTimes.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel4.ResumeLayout(false);
            this.panel4.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.panel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTouchTimes)).EndInit();
            this.tpInstallationCharges.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvInstallationCharges)).EndInit();
            this.tpInstallation.ResumeLayout(false);
            this.tpInstallation.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.tpHeldItems.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvHeldItems)).EndInit();
            this.tpLineNotes.ResumeLayout(false);
            this.tpRelatedService.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvRelatedService)).EndInit();
            this.tpQuoteNotes.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Disposes the component container when one was created, then lets the form release its
        /// controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }		
	}
}
