using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
	// WeltaRia.WebCommon has a Report class too: the report lists here hold the common library's.
	using Report = ZALDETIA.CommonLibrary.Report;

    /// <summary>
    /// A form that allows the user to select which report to print, fax or sign.
    /// </summary>
    public partial class SelectReport : System.Windows.Forms.Form
    {
        #region Help

        /// <summary>
        /// The help provider for the form.
        /// </summary>
        private HelpProvider hpHelpProvider;

        /// <summary>
        /// The name of the help file reference.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// The help file topic.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Select_Report_Form.htm";

        #endregion

        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private ReportOptions m_oReportOptions;
        private clsDataAccess oDA;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        private clsQuotation m_oCurrentQuote;

        private ZALDETIA.User.clsUser m_oUser;

        private bool m_bUseActiveReports = false;
        private string sReportName;
        private string m_sReportID;
        private string m_sReportDefinition;
        private string m_sRecordSetPattern;

        private bool m_bFaxAllowed = false;
        private bool m_bFaxOnly = false;
        private bool m_bSignAllowed = false;
        private bool m_hidePrintButton = false;

        //Multiple Quote Fields
        private List<Guid> m_lstClientIDs;
        private bool bPrintReport = false;
        private bool bFaxReport = false;
        private bool bSignReport = false;
        private ReportQuoteNum m_eReportQuoteNumber = ReportQuoteNum.SingleQuote;
        private bool m_bMultiQuoteSecurity;
        private ActiveReports.ActiveReportWrapper m_oActiveReport;

        /// <summary>
        /// Used to identify whether we are choosing reports for batch printing or not.
        /// </summary>
        private bool m_bBatchPrint = false;

        private Guid m_gCurrentQuoteID;

        private List<ActiveReport> m_alSelectedReports;

        private QuotePrintHeader m_CurrentSelectedQuotePrintHeader;
        private bool m_bShowLanguage;
        private bool m_bShowQuotePrintHeader;

        /// <summary>
        /// Initializes a new instance of the SelectReport class.
        /// Shows a form that allows the user to select a report.
        /// </summary>
        /// <param name="ClientIDs">The ClientIDs of quotes to print.</param>
        /// <param name="FaxOnly">Determines whether the allowable output for the report
        /// is print or fax only.</param>
        /// <param name="AppObject">The application object.</param>
        /// <param name="ProgrammingPoints">The programming points for the current client</param>
        /// <param name="CurrentQuote">The current Quote information</param>
        /// <param name="ChooseReportForBatchPrinting">Whether reports are chosen for batch printing.</param>
        /// <param name="DefaultToEmail">Whether the fax/e-mail button is the default button.</param>
        /// <param name="DisallowSign">Whether signing reports is disallowed.</param>
        public SelectReport(
            List<Guid> ClientIDs
            , bool FaxOnly
            , ZALDETIA.ApplicationObject.clsApplicationObject AppObject
            , WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints
            , clsQuotation CurrentQuote
            , bool ChooseReportForBatchPrinting
            , bool DefaultToEmail
            , bool DisallowSign)
        {


            // InitializeComponent must run first, because every later step in this constructor
            // reads or changes designer controls.
            InitializeComponent();

            #region Setup Help Button

            // Create a new HelpProvider object.
            this.hpHelpProvider = new HelpProvider();

            // Enable the help button
            this.HelpButton = true;



            // Assign a help file to the HelpProvider and associate it to the form.
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // Assign a topic to this particular form.
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            // Make the control point to a particular PAGE on the MSDN page. If we don't set this
            // then it will only show the contents of the help file.
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            // Enable the help provider for this form.
            this.hpHelpProvider.SetShowHelp(this, true);

            #endregion

            // Every permission flag below must be settled before ShowMultiQuote, LoadReports and
            // UpdateButtons run, because those steps read the flags and not the arguments.
            LocalDataAccess.clsDataAccess DA = AppObject.LocalDataAccess;
            m_bUseActiveReports = AppObject.AppConfig.UseActiveReports;
            bool bAutoLoadReports = AppObject.AppConfig.AutoLoadReports;
            m_bFaxOnly = FaxOnly;
            // Signing needs all of these: the caller does not disallow it, this is not batch
            // selection, ActiveReports are in use, and the user has the signing permission.
            m_bSignAllowed = !DisallowSign && !ChooseReportForBatchPrinting && m_bUseActiveReports && AppObject.User.ValidateSecurity("CanSignReportsInCenterPoint");
            m_hidePrintButton = false;
            this.m_alSelectedReports = new List<ActiveReport>();

            m_oAppObject = AppObject;
            this.Icon = AppObject.AppConfig.ApplicationIconActual;
            m_oProgrammingPoints = ProgrammingPoints;
            m_oCurrentQuote = CurrentQuote;
            // Guid.Empty stands for "no current quote". LoadProductionPaperwork tests for it to
            // choose between the unfiltered query and the query limited to this quote.
            m_gCurrentQuoteID = (m_oCurrentQuote == null ? Guid.Empty : m_oCurrentQuote.QuotationID);



            oDA = DA;
            m_lstClientIDs = ClientIDs;

            // && binds tighter than ||, so this reads as: not batch AND ((FaxQueue permission AND
            // network available) OR e-mail from the local machine). For example, if the user is
            // offline but local e-mail is configured, faxing is still allowed.
            this.m_bFaxAllowed = !ChooseReportForBatchPrinting && (AppObject.User.ValidateSecurity("FaxQueue") && AppObject.NetworkIsAvailable || AppObject.AppConfig.EmailReportsFromLocalMachine);
            
            // Batch selection always turns off the multi-quote tab. ShowMultiQuote then lays out
            // the single-quote panel alone.
            m_bMultiQuoteSecurity = !ChooseReportForBatchPrinting && AppObject.User.ValidateSecurity("MultipleQuotePrinting");
            m_oUser = AppObject.User;

            m_bBatchPrint = ChooseReportForBatchPrinting;

            //Strings
            if (!string.IsNullOrEmpty(m_oAppObject.AppConfig.SelectReportFaxButtonLabel))
            {
                // The configured label replaces the designer text only when it is non-empty.
                butFax.Text = m_oAppObject.AppConfig.SelectReportFaxButtonLabel;
            }

            if (m_oAppObject.AppConfig.SelectReportTitle != null && m_oAppObject.AppConfig.SelectReportTitle.Length > 0)
            {
                this.Text = m_oAppObject.AppConfig.SelectReportTitle;
            }



            //Setup Quote options 
            ShowMultiQuote(CurrentQuote);

            //Load our reports
            LoadReports();



            // In batch mode the print button accepts the chosen reports instead of printing them,
            // and the list allows several reports to be selected, which GetReportsForBatchPrinting
            // walks.
            if (ChooseReportForBatchPrinting)
            {
                listReports.DoubleClick +=new EventHandler(butPrint_Click);
                butPrint.Text = "&Accept";
                listReports.SelectionMode = SelectionMode.MultiExtended;
            }

            // With exactly one report and no fax or sign button to offer, there is nothing for the
            // user to choose, so the report is loaded without waiting for a click.
            if (bAutoLoadReports && !this.m_bFaxAllowed && !m_bSignAllowed && listReports.Items.Count == 1)
            {
                //Automatically load our report
                this.listReports.SelectedItem = listReports.Items[0];
                this.AutoloadReport();
            }

            //Only show language options if the Generate Reports in Alternate Languages check box is checked and there is more than one selection box in the application
            if(m_oAppObject.User.ValidateSecurity("CanTranslateReports") && m_oAppObject.AppConfig.CultureSelectionOptions.Count > 1)
            {
                LoadLanguages();
                m_bShowLanguage = true;
            }
            else
            {
                this.pnlLanguageSelect.Visible = false;
                m_bShowLanguage = false;
            }

            if (DefaultToEmail)
            {
                // With this set, Enter and the list double-click (which forwards to AcceptButton)
                // both send the report by fax or e-mail instead of choosing it.
                this.AcceptButton = this.butFax;
            }

            //Set appropriate headers text
            this.tpSingle.Text = String.Format(tpSingle.Text, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            this.tpMulti.Text = String.Format(tpMulti.Text, m_oAppObject.AppConfig.SystemNameRetailQuotePluralCaps);

            // LoadQuotePrintHeader sets m_bShowQuotePrintHeader and LoadLanguages sets
            // m_bShowLanguage above, and ProcessUILogic reads both. It must therefore run after
            // both and exactly once.
            LoadQuotePrintHeader();
            ProcessUILogic();

            // m_hidePrintButton must be settled before the final UpdateButtons call, which is the
            // first call to read it with its final value.
            if (m_oAppObject.User.Manufacturer)
            {
                if (m_oAppObject.User.ValidateSecurity("CanOnlyEmailReportsToUser"))
                {
                    m_hidePrintButton = true;
                }
            }

            // Earlier list selections have already called UpdateButtons while flags were still
            // being set. This last call applies the complete state.
            this.UpdateButtons();

        }

        /// <summary>
        /// Update the buttons in the form.  This used to be that these buttons were maintained in a tool strip on the bottom of the form, but that was changed to provide more space for the reports listing.  Now we just hide/show buttons as necessary.
        /// </summary>
        private void UpdateButtons()
        {
            // The fax and sign buttons apply only to the current-quote tab. The print and OK
            // buttons stay available on the multi-quote tab.
            bool showButtons = tcBoth.SelectedTab == tpSingle;
            // Validate that report is appropriate for faxing.  As whole, we unset faxing if this is not the correct tab, because we could be on the "multi tab" and I don't think that faxing is allowed.
            butFax.Enabled = (m_bFaxAllowed && showButtons) && !m_bBatchPrint;
            // Validate that the report is appropriate for printing.  This is used to allow faxing only and restricting what can print.
            // We allow printing for the "multi" tab.
            butPrint.Enabled = (!m_bFaxOnly && !m_hidePrintButton);
            // Same logic as the butPrint button.
            BtnOK.Enabled = (!m_bFaxOnly && !m_bBatchPrint);

            // Short-circuit order matters. The cast to ActiveReport is only reached when
            // ActiveReports are in use and an item is selected, because the list holds Report
            // objects otherwise.
            butSign.Enabled = (m_bSignAllowed && tcBoth.SelectedTab == tpSingle && !m_bBatchPrint && !m_bFaxOnly && m_bUseActiveReports && this.listReports.SelectedItem != null && ((ActiveReport)this.listReports.SelectedItem).CanSign);

            // Hide the buttons if they are not sensible, by inspecting all the buttons.
            foreach (Button b in new[] { butPrint, BtnOK, butFax, butSign })
            {
                // Disabled buttons are hidden as well. Since pnlButtons is a FlowLayoutPanel, the
                // remaining buttons close the gap.
                b.Visible = b.Enabled;
            }
        }

        /// <summary>
        /// The name of the report selected by the user.
        /// </summary>
        public string ReportName
        {
            get { return this.sReportName; }
        }

        /// <summary>
        /// The id of the report selected by the user.
        /// </summary>
        public string ReportID
        {
            get { return this.m_sReportID; }
        }

        /// <summary>
        /// Indicates whether or not to print the selected report.
        /// </summary>
        public bool PrintReport
        {
            get{ return this.bPrintReport; }
        }

        /// <summary>
        /// Indicates whether or not to fax the selected report.
        /// </summary>
        public bool FaxReport
        {
            get{ return this.bFaxReport; }
        }

        /// <summary>
        /// Indicates that we are going to sign this report.
        /// </summary>
        public bool SignReport
        {
            get { return this.bSignReport; }
        }


        /// <summary>
        /// The xml definition of the report selected by the user.
        /// </summary>
        public string ReportDefinition
        {
            get { return this.m_sReportDefinition; }
        }

        /// <summary>
        /// The recordset pattern of the report selected by the user.
        /// </summary>
        public string RecordSetPattern
        {
            get { return this.m_sRecordSetPattern; }
        }

        // The layout type of the index chosen by the user.
        public ActiveReportLayoutType LayoutType { get; private set; }

        /// <summary>
        /// Gets the available report options.
        /// </summary>
        public ReportOptions AvailableReportOptions
        {
            get{ return this.m_oReportOptions; }
        }

        /// <summary>
        /// The reportQuoteNumber for multi quote reporting.
        /// </summary>
        public ReportQuoteNum ReportQuoteNumber
        {
            get { return m_eReportQuoteNumber; }
        }

        /// <summary>
        /// List of reports if multiple selection is allowed.
        /// </summary>
        public List<ActiveReport> SelectedReports
        {
            get { return this.m_alSelectedReports; }
        }

        /// <summary>
        /// Gets the selected report.
        /// </summary>
        public ActiveReports.ActiveReportWrapper ActiveReport
        {
            get { return this.m_oActiveReport; }
        }

        /// <summary>
        /// The ID of the alternate culture selected.
        /// Invariant Culture ID will be passed by default unless a culture is corrently selected.
        /// </summary>
        public int AlternateCultureID
        {
            get
            {
                // The invariant culture's LCID (127) is returned when no language is picked, which
                // includes the case where the language panel is hidden.
                int cultureID = CultureInfo.InvariantCulture.LCID;;
                if (cboLanguage.SelectedItem != null)
                {
                    cultureID = ((CultureInfo)cboLanguage.SelectedItem).LCID;
                }
                return cultureID;
            }
        }


        /// <summary>
        /// Gets the Quote Print Header as defined by the Repository.  If this returns null, do not print / add Quote Header.
        /// </summary>
        public QuotePrintHeader CurrentPrintHeader
        {
            get { return this.m_CurrentSelectedQuotePrintHeader; }
        }

        public List<ScriptReference> ScriptReferences { get; private set; }

        /// <summary>
        /// Loads the available reports.
        /// </summary>
        private void LoadReports()
        {
            // Only the ActiveReports path fills the lists here. When it is off, both lists are
            // left as they are.
            if(m_bUseActiveReports)
            {
                listReports.Items.Clear();
                listReportsMulti.Items.Clear();
                foreach (ActiveReport rpt in PrintQuoteReport.GetAvailableCenterpointReports(m_bMultiQuoteSecurity, this.m_oProgrammingPoints, this.m_oCurrentQuote, this.m_oAppObject, this.m_lstClientIDs))
                {
                    // Each report goes to exactly one list, depending on its quote scope:
                    // current-quote reports go to the single tab, and all others go to the multi
                    // tab.
                    if(ReportQuoteNum.SingleQuote == rpt.ReportQuoteNumber)
                    {
                        listReports.Items.Add(rpt);
                    }
                    else
                    {
                        listReportsMulti.Items.Add(rpt);
                    }
                }

                //Select Defaults
                if(listReports.Items.Count > 0)
                {
                    // Selecting index 0 raises SelectedIndexChanged, which fills the description
                    // box and refreshes the buttons.
                    listReports.SelectedIndex = 0;
                }
                if(listReportsMulti.Items.Count > 0)
                {
                    listReportsMulti.SelectedIndex = 0;
                }

                // Production paperwork is appended after the default selection is made, so the
                // first standard report stays selected.
                if (m_oAppObject.AppConfig.ProductionPaperworkIncludedInReports)
                {
                    this.LoadProductionPaperwork();
                }
            }
        }

        /// <summary>
        /// To load Production paper work based on the security.
        /// </summary>
        private void LoadProductionPaperwork()
        {
            // Production paperwork is listed only for manufacturer users, and only in a
            // Calnovio environment.
            if (m_oUser.Manufacturer)
            {
                try
                {
                    if (m_oAppObject.RemoteDataAccessSQL.IsCalnovioEnvironment())
                    {
                        using (SqlConnection conn = new SqlConnection(m_oAppObject.AppConfig.SQLServerConnectionString))
                        using (SqlCommand comm = conn.CreateCommand())
                        {
                            conn.Open();

                            List<string> objSecurity = new List<string>();
                            // This fills objSecurity with the user's permissions. The clause built
                            // from them is appended to every WHERE branch, so only report rows the
                            // user may see are returned.
                            User.clsUser.GetUserPermissionsRelevantToCalnovioObjectSecurity(this.m_oUser, conn, null, 3, objSecurity, 900);
                            string objSecurityClause = User.clsUser.GetAvailableCalnovioObjectSecurityClause("SchedulerActiveReports", 3, objSecurity, true);

                            const string sCommandTextSingleQuote = "SELECT DISTINCT SchedulerActiveReports.ReportID, ISNULL(SchedulerActiveReports.Name,'') + ' - ' + MasterSchedules.Name AS Name, ScheduleReports.ScheduleID, SchedulerActiveReports.Description FROM dbo.ScheduleReports INNER JOIN dbo.SchedulerActiveReports ON SchedulerActiveReports.ReportID = ScheduleReports.ReportID INNER JOIN dbo.MasterSchedules ON MasterSchedules.MasterScheduleID = ScheduleReports.ScheduleID ";
                            string sCommandText;
                            // When there is no current quote, every report flagged ShowInCP is
                            // listed. Otherwise only reports whose schedule is tied to a work
                            // order of this quote are listed.
                            if (m_gCurrentQuoteID == Guid.Empty)
                            {
                                sCommandText = sCommandTextSingleQuote + "WHERE SchedulerActiveReports.ShowInCP = CAST(1 AS BIT) AND " + objSecurityClause;
                            }
                            else
                            {
                                // The {0} placeholder takes the alias of the table that supplies
                                // WorkOrderID: ASeq for the assembly-instance path and WTMS for
                                // the direct work-order path.
                                const string sCommandTextConditions = "INNER JOIN dbo.WorkOrders WO ON WO.WorkOrderID = {0}.WorkOrderID INNER JOIN dbo.LineItems LI on WO.LineItemID = LI.LineItemID INNER JOIN dbo.LineItemMaster LIM on LIM.LineItemMasterID = LI.LineItemMasterID ";
                                // A schedule can reach the quote through assembly instances or
                                // directly through work orders. UNION merges both paths and drops
                                // rows that appear in both.
                                sCommandText = sCommandTextSingleQuote + "INNER JOIN dbo.AssembliesToMasterSchedules ATMS ON ATMS.MasterScheduleID = MasterSchedules.MasterScheduleID INNER JOIN dbo.AssemblyInstances ASeq ON ASeq.AssemblyInstanceID = ATMS.AssemblyInstanceID " + string.Format(sCommandTextConditions, "ASeq") + "WHERE LIM.QuoteID = @QuoteID AND SchedulerActiveReports.ShowInCP = CAST(1 AS BIT) AND " + objSecurityClause + " UNION " + sCommandTextSingleQuote + "INNER JOIN dbo.WorkOrdersToMasterSchedules WTMS ON WTMS.MasterScheduleID = MasterSchedules.MasterScheduleID " + string.Format(sCommandTextConditions, "WTMS") + "WHERE LIM.QuoteID = @QuoteID AND SchedulerActiveReports.ShowInCP = CAST(1 AS BIT) AND " + objSecurityClause;
                                // @QuoteID is added only in this branch because only this command
                                // text refers to it.
                                comm.Parameters.AddWithValue("@QuoteID", m_gCurrentQuoteID);
                            }
                            comm.Parameters.AddWithValue("@UserID", m_oUser.UserID);

                            comm.CommandText = sCommandText;
                            using (SqlDataReader dr = comm.ExecuteReader())
                            {
                                while (dr.Read())
                                {

                                    var reportInfo = new ActiveReport();
                                    // Each column is copied only when it is not NULL. For a NULL
                                    // column the ActiveReport keeps whatever value it was created
                                    // with.
                                    if (dr["ReportID"] != DBNull.Value)
                                    {
                                        reportInfo.ID = dr["ReportID"].ToString();
                                    }
                                    if (dr["Name"] != DBNull.Value)
                                    {
                                        reportInfo.Name = dr["Name"].ToString();
                                    }
                                    if (dr["Description"] != DBNull.Value)
                                    {
                                        reportInfo.Description = dr["Description"].ToString();
                                    }
                                    if (dr["ScheduleID"] != DBNull.Value)
                                    {
                                        // A nonzero ScheduleID is what the click handlers test to
                                        // send a report through GetProductionReport instead of the
                                        // options dialog.
                                        reportInfo.ScheduleID = Convert.ToInt32(dr["ScheduleID"]);
                                    }
                                    // Production reports always go to the current-quote list, next
                                    // to the standard reports.
                                    listReports.Items.Add(reportInfo);
                                }
                            }
                        }
                    }
                }
                catch
                {
                }

            }
        }

        /// <summary>
        /// Used to print the report directly from click of Print button or double click of dialog.
        /// This is done wherever opening a report dialog is needed but we want to print the report
        /// without opening the dialog.
        ///</summary>
        private void AutoloadReport()
        {
            //Handle all the reports for batch printing here.
            //This would avoid report selection/generation in multiple places.
            if (m_bBatchPrint)
            {
                // Batch selection collects the highlighted reports and their options instead of
                // choosing a single report.
                GetReportsForBatchPrinting();
                return;
            }

            Cursor = Cursors.WaitCursor;

            Report oReport;
            ActiveReport oActiveReport;
            ListBox listReportsBox = null;

            // Auto-loading always works on the current-quote list, so the quote scope is fixed to
            // the current quote.
            listReportsBox = this.listReports;
            m_eReportQuoteNumber = ReportQuoteNum.SingleQuote;

            if(listReportsBox != null && listReportsBox.SelectedItem != null)
            {
                if(m_bUseActiveReports)
                {
                    oActiveReport = ((ActiveReport)listReportsBox.SelectedItem);

                    //If this is production paper work, the report needs to be retrived from scheduler rama
                    if (oActiveReport.ScheduleID != 0)
                    {
                        m_oActiveReport = this.GetProductionReport(oActiveReport);
                        // A null wrapper means the production report has no data for this quote.
                        // DialogResult is left unchanged and the user sees a message instead.
                        if (m_oActiveReport == null)
                        {
                            Cursor = Cursors.Default;
                            ZALDETIABox.Show(CenterpointUIResources.Strings.TheReportSelectedForTheCurrentQuoteHasNoData, CenterpointUIResources.Strings.Validation);
                        }
                        else
                        {
                            m_sReportID = oActiveReport.ID;
                            sReportName = oActiveReport.Name;

                            this.DialogResult = DialogResult.OK;
                        }

                    }
                    else
                    {
                        // Reports without an options XML skip the options dialog entirely.
                        if (oActiveReport.ReportOptionsXml != null && oActiveReport.ReportOptionsXml.Length > 0)
                        {
                            FormReportOptions oRepOp = new FormReportOptions(this.Icon
                                , oActiveReport.ID
                                , oActiveReport.ReportOptionsXml
                                , m_oAppObject);

                            // FormReportOptions is only shown when the XML yields options.
                            // Otherwise its AvailableReportOptions is still taken as is.
                            if (oRepOp.HasOptions)
                            {
                                oRepOp.ShowDialog(this);
                                if (oRepOp.DialogResult == DialogResult.Cancel)
                                {
                                    // None keeps the modal form open, so cancelling the options
                                    // returns the user to the report list instead of closing the
                                    // selection.
                                    this.DialogResult = DialogResult.None;
                                }
                                else if (oRepOp.DialogResult == DialogResult.OK)
                                {
                                    m_oReportOptions = oRepOp.AvailableReportOptions;
                                    sReportName = oActiveReport.Name;
                                    m_sReportID = oActiveReport.ID;
                                    m_sReportDefinition = oActiveReport.Definition;
                                    m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                    LayoutType = oActiveReport.LayoutType;
                                    ScriptReferences = oActiveReport.ScriptReferences;
                                    bPrintReport = false;
                                    this.DialogResult = DialogResult.OK;
                                }
                            }
                            else
                            {
                                m_oReportOptions = oRepOp.AvailableReportOptions;
                                sReportName = oActiveReport.Name;
                                m_sReportID = oActiveReport.ID;
                                m_sReportDefinition = oActiveReport.Definition;
                                m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                LayoutType = oActiveReport.LayoutType;
                                ScriptReferences = oActiveReport.ScriptReferences;
                                bPrintReport = false;
                                this.DialogResult = DialogResult.OK;
                            }
                        }
                        else
                        {
                            sReportName = oActiveReport.Name;
                            m_sReportID = oActiveReport.ID;
                            m_sReportDefinition = oActiveReport.Definition;
                            m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                            LayoutType = oActiveReport.LayoutType;
                            ScriptReferences = oActiveReport.ScriptReferences;
                            bPrintReport = false;
                            this.DialogResult = DialogResult.OK;
                        }
                    }
                }
                else
                {
                    // Without ActiveReports the list holds Report items, whose numeric ID is
                    // stored as a string in m_sReportID.
                    oReport = (Report)listReports.SelectedItem;
                    sReportName = oReport.Name;
                    m_sReportID = oReport.ID.ToString();
                    bPrintReport = false;
                    this.DialogResult = DialogResult.OK;
                }
                // The "None" entry is a string, so the "as" cast yields null for it. A null
                // CurrentPrintHeader means no header is printed.
                m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
            }

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// This method loads all the Alternate Cultures Selected in the Application Config UTI
        /// in to a combo box control
        /// </summary>
        private void LoadLanguages()
        {
            //Add Invariant Culture 
            List<CultureInfo> cultures = new List<CultureInfo>();
            // The invariant culture is always offered first and acts as the default, even when no
            // configured culture is valid.
            cultures.Add(CultureInfo.InvariantCulture);
            //Add Alternate Cultures
            CultureInfo culture;
            int culture_lcid;
            foreach(string cultureID in m_oAppObject.AppConfig.CultureSelectionOptions)
            {
                // Configured entries may be a numeric LCID or a culture name. Each form goes to
                // the matching CultureInfo constructor.
                if (int.TryParse(cultureID, out culture_lcid))
                {
                    try
                    {
                        // An unknown LCID or name throws here, and that entry is dropped.
                        culture = new CultureInfo(culture_lcid);
                        //Add culture only if it exists on the installed system.
                        if (!cultures.Contains(culture) && Array.IndexOf(this.m_oAppObject.InstalledCultures, culture) >= 0)
                        {
                            cultures.Add(culture);
                        }
                    }
                    catch
                    {
                        //do nothing for now
                    }
                }
                else
                {
                    //if int can not parse then cultureID maybe be a string
                    try
                    {
                        culture = new CultureInfo(cultureID);
                        //Add culture only if it exists on the installed system.
                        if (!cultures.Contains(culture) && Array.IndexOf(this.m_oAppObject.InstalledCultures, culture) >= 0)
                        {
                            cultures.Add(culture);
                        }
                    }
                    catch
                    {
                        //do nothing for now
                    }
                }
            }

            //Set Datasource of the Control to the prepared List.
            this.cboLanguage.DataSource = cultures;
            // The invariant culture is selected explicitly so that AlternateCultureID reports it
            // until the user picks another language.
            this.cboLanguage.SelectedItem = CultureInfo.InvariantCulture;
        }

        /// <summary>
        /// Event handler for the OK button's Click event.
        /// Sets the Selected report properties to the selected report by user.
        /// If a report is selected then set DialogResult to DialogResult.OK.
        /// </summary>
        /// <param name="sender">The object that sent the event.</param>
        /// <param name="e">The EventArgs for this event.</param>
        private void BtnOK_Click(object sender, System.EventArgs e)
        {
            //Handle all the reports for batch printing here.
            //This would avoid report selection/generation in multiple places.
            if (m_bBatchPrint)
            {
                GetReportsForBatchPrinting();
                return;
            }

            Cursor = Cursors.WaitCursor;

            Report oReport;
            ActiveReport oActiveReport;
            ListBox listReportsBox = null;
            // The active tab decides both which list the report comes from and whether it is
            // reported for the current quote or for all quotes.
            if(tcBoth.SelectedTab == tpSingle)
            {
                listReportsBox = this.listReports;
                m_eReportQuoteNumber = ReportQuoteNum.SingleQuote;
            }
            else if(tcBoth.SelectedTab == tpMulti)
            {
                listReportsBox = this.listReportsMulti;
                m_eReportQuoteNumber = ReportQuoteNum.MultiQuote;
            }

            if(listReportsBox != null && listReportsBox.SelectedItem != null)
            {
                if(m_bUseActiveReports)
                {
                    oActiveReport = ((ActiveReport)listReportsBox.SelectedItem);
                    // This is set before branching, so ReportID reflects the selection even when
                    // the production report has no data or the options dialog is cancelled.
                    m_sReportID = oActiveReport.ID;

                    //If this is production paper work, the report needs to be retrived from scheduler rama
                    if (oActiveReport.ScheduleID != 0)
                    {
                        m_oActiveReport = this.GetProductionReport(oActiveReport);
                        if (m_oActiveReport == null)
                        {
                            Cursor = Cursors.Default;
                            ZALDETIABox.Show(CenterpointUIResources.Strings.TheReportSelectedForTheCurrentQuoteHasNoData, CenterpointUIResources.Strings.Validation);
                        }
                        else
                        {
                            sReportName = oActiveReport.Name;
                            m_sReportID = oActiveReport.ID; 

                            this.DialogResult = DialogResult.OK;
                        }

                    }
                    else
                    {
                        if (oActiveReport.ReportOptionsXml != null && oActiveReport.ReportOptionsXml.Length > 0)
                        {
                            FormReportOptions oRepOp = new FormReportOptions(this.Icon
                                , oActiveReport.ID
                                , oActiveReport.ReportOptionsXml
                                , m_oAppObject);

                            if (oRepOp.HasOptions)
                            {
                                oRepOp.ShowDialog(this);
                                if (oRepOp.DialogResult == DialogResult.Cancel)
                                {
                                    this.DialogResult = DialogResult.None;
                                }
                                else if (oRepOp.DialogResult == DialogResult.OK)
                                {
                                    m_oReportOptions = oRepOp.AvailableReportOptions;
                                    sReportName = oActiveReport.Name;
                                    m_sReportID = oActiveReport.ID;
                                    m_sReportDefinition = oActiveReport.Definition;
                                    m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                    LayoutType = oActiveReport.LayoutType;
                                    ScriptReferences = oActiveReport.ScriptReferences;
                                    bPrintReport = false;
                                    this.DialogResult = DialogResult.OK;
                                }
                            }
                            else
                            {
                                m_oReportOptions = oRepOp.AvailableReportOptions;
                                sReportName = oActiveReport.Name;
                                m_sReportID = oActiveReport.ID;
                                m_sReportDefinition = oActiveReport.Definition;
                                m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                LayoutType = oActiveReport.LayoutType;
                                ScriptReferences = oActiveReport.ScriptReferences;
                                bPrintReport = false;
                                this.DialogResult = DialogResult.OK;
                            }
                        }
                        else
                        {
                            sReportName = oActiveReport.Name;
                            m_sReportID = oActiveReport.ID;
                            m_sReportDefinition = oActiveReport.Definition;
                            m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                            LayoutType = oActiveReport.LayoutType;
                            ScriptReferences = oActiveReport.ScriptReferences;
                            bPrintReport = false;
                            this.DialogResult = DialogResult.OK;
                        }
                    }
                }
                else
                {
                    oReport = (Report)listReports.SelectedItem;
                    sReportName = oReport.Name;
                    m_sReportID = oReport.ID.ToString();
                    bPrintReport = false;
                    this.DialogResult = DialogResult.OK;
                }

                m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
            }

            Cursor = Cursors.Default;
        }

        /// <summary>
        /// A null result means the production report has no data. Every caller shows a message in
        /// that case instead of closing.
        /// </summary>
        private ActiveReports.ActiveReportWrapper GetProductionReport(ActiveReport oReport)
        {
            return PrintQuoteReport.GetProductionReport(this.m_oCurrentQuote, oReport.ID, oReport.ScheduleID, m_oAppObject);
        }

        /// <summary>
        /// This builds SelectedReports from every highlighted report. Each report carries its own
        /// options, because a batch can hold several reports.
        /// </summary>
        private void GetReportsForBatchPrinting()
        {
            // This list would always have one item in the single print mode.
            for (int i = 0; i < this.listReports.SelectedItems.Count; i++)
            {
                ActiveReport oReportOption = (ActiveReport)listReports.SelectedItems[i];

                if (oReportOption.ReportOptionsXml != null && oReportOption.ReportOptionsXml.Length > 0)
                {
                    FormReportOptions oRepOp = new FormReportOptions(this.Icon
                        , oReportOption.ID
                        , oReportOption.ReportOptionsXml
                        , m_oAppObject);

                    if (oRepOp.HasOptions)
                    {
                        oRepOp.ShowDialog(this);
                        if (oRepOp.DialogResult == System.Windows.Forms.DialogResult.Cancel && this.listReports.SelectedItems.Count == 1)
                        {
                            //Show the same form again,if the user cancels the dialog
                            this.DialogResult = System.Windows.Forms.DialogResult.None;
                            return;
                        }
                        else if (oRepOp.DialogResult == System.Windows.Forms.DialogResult.OK)
                        {
                            // In batch mode the options are stored on the report itself, not in
                            // m_oReportOptions, because that field holds only one set.
                            oReportOption.AvailableReportOptions = oRepOp.AvailableReportOptions;
                            this.DialogResult = DialogResult.OK;
                        }
                    }
                    else
                    {
                        oReportOption.AvailableReportOptions = oRepOp.AvailableReportOptions;
                    }
                }
                m_alSelectedReports.Add(oReportOption);
            }
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        /// <summary>
        /// Event handler for the listReports SelectedIndexChanged event.
        /// Displays the selected report's description.
        /// </summary>
        /// <param name="sender">The object that sent the event.</param>
        /// <param name="e">The EventArgs for this event.</param>
        private void listReports_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if(m_bUseActiveReports)
            {
                if(listReports.SelectedItem != null)
                {
                    ActiveReport oReport = (ActiveReport)listReports.SelectedItem;
                    this.textDesc.Text = oReport.Description;

                }
            }
            else
            {
                if(listReports.SelectedItem != null)
                {
                    Report oReport = (Report)listReports.SelectedItem;
                    this.textDesc.Text = oReport.Desc;
                }
            }
            // The sign button depends on the selected report's CanSign flag, so the buttons are
            // refreshed on every selection change.
            UpdateButtons();
        }


        /// <summary>
        /// listReportsMulti SelectedIndexChanged event.
        /// Displays the selected report's description.
        /// </summary>
        /// <param name="sender">The object that sent the event.</param>
        /// <param name="e">The EventArgs for this event.</param>
        private void listReportsMulti_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if(m_bUseActiveReports)
            {
                if(listReportsMulti.SelectedItem != null)
                {
                    ActiveReport oReport = (ActiveReport)listReportsMulti.SelectedItem;
                    this.txtDescMulti.Text = oReport.Description;

                }
            }
            else 
            {
                if(listReportsMulti.SelectedItem != null)
                {
                    Report oReport = (Report)listReportsMulti.SelectedItem;
                    this.txtDescMulti.Text = oReport.Desc;
                }
            }
            UpdateButtons();
        }

        /// <summary>
        /// Event handler for the Print button's Click event.
        /// Sets the Selected report properties to the selected report by user.
        /// If a report is selected then display the report's preview dialog.
        /// Set DialogResult to DialogResult.OK and set PrintReport to true if report is not empty.
        /// </summary>
        /// <param name="sender">The object that sent the event.</param>
        /// <param name="e">The EventArgs for this event.</param>
        private void butPrint_Click(object sender, System.EventArgs e)
        {
            //Handle all the reports for batch printing here.
            //This would avoid report selection/generation in multiple places.
            if (m_bBatchPrint)
            {
                GetReportsForBatchPrinting();
                return;
            }

            Cursor = Cursors.WaitCursor;

            Report oReport;
            ActiveReport oActiveReport;
            ListBox listReportsBox = null;
            // As in BtnOK_Click, the active tab selects the list and the quote scope.
            if(tcBoth.SelectedTab == tpSingle)
            {
                listReportsBox = this.listReports;
                m_eReportQuoteNumber = ReportQuoteNum.SingleQuote;
            }
            else if(tcBoth.SelectedTab == tpMulti)
            {
                listReportsBox = this.listReportsMulti;
                m_eReportQuoteNumber = ReportQuoteNum.MultiQuote;
            }

            if(listReportsBox != null && listReportsBox.SelectedItem != null)
            {
                if(m_bUseActiveReports)
                {
                    oActiveReport = ((ActiveReport)listReportsBox.SelectedItem);

                    //If this is production paper work, the report needs to be retrived from scheduler rama
                    if (oActiveReport.ScheduleID != 0)
                    {
                        m_oActiveReport = this.GetProductionReport(oActiveReport);
                        if (m_oActiveReport == null)
                        {
                            Cursor = Cursors.Default;
                            ZALDETIABox.Show(CenterpointUIResources.Strings.TheReportSelectedForTheCurrentQuoteHasNoData, CenterpointUIResources.Strings.Validation);
                        }
                        else
                        {
                            sReportName = oActiveReport.Name;
                            m_sReportID = oActiveReport.ID;

                            // bPrintReport tells the caller to print the report, instead of only
                            // choosing it as the OK button does.
                            bPrintReport = true;
                            this.DialogResult = DialogResult.OK;
                        }
                    }
                    else
                    {
                        if (oActiveReport.ReportOptionsXml != null && oActiveReport.ReportOptionsXml.Length > 0)
                        {
                            FormReportOptions oRepOp = new FormReportOptions(this.Icon
                                , oActiveReport.ID
                                , oActiveReport.ReportOptionsXml
                                , m_oAppObject);

                            if (oRepOp.HasOptions)
                            {
                                oRepOp.ShowDialog(this);
                                if (oRepOp.DialogResult == DialogResult.Cancel)
                                {
                                    this.DialogResult = DialogResult.None;
                                }
                                else if (oRepOp.DialogResult == DialogResult.OK)
                                {
                                    m_oReportOptions = oRepOp.AvailableReportOptions;

                                    m_sReportDefinition = oActiveReport.Definition;
                                    m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                    LayoutType = oActiveReport.LayoutType;
                                    ScriptReferences = oActiveReport.ScriptReferences;
                                    bPrintReport = true;
                                    this.DialogResult = DialogResult.OK;
                                }
                            }
                            else
                            {
                                m_sReportDefinition = oActiveReport.Definition;
                                m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                m_oReportOptions = oRepOp.AvailableReportOptions;
                                LayoutType = oActiveReport.LayoutType;
                                ScriptReferences = oActiveReport.ScriptReferences;
                                bPrintReport = true;
                                this.DialogResult = DialogResult.OK;
                            }
                        }
                        else
                        {
                            m_sReportDefinition = oActiveReport.Definition;
                            m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                            LayoutType = oActiveReport.LayoutType;
                            ScriptReferences = oActiveReport.ScriptReferences;
                            bPrintReport = true;
                            this.DialogResult = DialogResult.OK;
                        }
                    }
                    // Name and ID are copied after the branches, so they follow the selection on
                    // every ActiveReports path through this handler.
                    sReportName = oActiveReport.Name;
                    m_sReportID = oActiveReport.ID;
                }
                else
                {
                    oReport = (Report)listReportsBox.SelectedItem;
                    sReportName = oReport.Name;
                    m_sReportID = oReport.ID.ToString();
                    bPrintReport = true;
                    this.DialogResult = DialogResult.OK;
                }
            }
            m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Event handler for the Fax button's Click event.
        /// Sets the Selected report properties to the selected report by user.
        /// If a report is selected then display the report's preview dialog.
        /// Set DialogResult to DialogResult.OK and set FaxReport to true if report is not empty.
        /// </summary>
        /// <param name="sender">The object that sent the event.</param>
        /// <param name="e">The EventArgs for this event.</param>
        private void butFax_Click(object sender, System.EventArgs e)
        {
            //Handle all the reports for batch printing here.
            //This would avoid report selection/generation in multiple places.
            if (m_bBatchPrint)
            {
                GetReportsForBatchPrinting();
                return;
            }

            Cursor = Cursors.WaitCursor;
            // Fax and e-mail work only for the current quote. On the multi tab the user gets an
            // error message instead.
            if(tcBoth.SelectedTab == tpSingle)
            {
                m_eReportQuoteNumber = ReportQuoteNum.SingleQuote;
                if(listReports.SelectedItem != null)
                {

                    Report oReport;
                    ActiveReport oActiveReport;

                    //If we are using a "live" quote, check to see if the quote is synchronized.  If not, then prompt the user that the quote may be out of date.
                    //If it is not out of date, continue.  If it is out of date, prompt them to see if they still want to fax it despite the incorrect nature of the quote.
                    bool bReportSelected = true;

                    // The staleness check is done only for a saved quote (non-empty ID) and only
                    // for non-manufacturer users.
                    if (m_oCurrentQuote != null && m_oCurrentQuote.QuotationID != Guid.Empty && !m_oAppObject.User.Manufacturer)
                    {
                        DateTime lastUpdate = DateTime.MinValue;
                        // The prompt appears only when the server answers ok and its last-update
                        // time differs from the one the client loaded. If the server call fails,
                        // the prompt is skipped.
                        ReturnCodes returnCode = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(m_oCurrentQuote.QuotationID, ref lastUpdate);
                        //If our data's out of date, prompt the user.
                        if (returnCode == ReturnCodes.Success && m_oCurrentQuote.LastServerUpdate != lastUpdate)
                        {
                            string defaultMessage = string.Format(CenterpointUIResources.Strings.TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateThgeQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
                            string defaultTitle = string.Format(CenterpointUIResources.Strings.QuoteNotSynchronized, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                            // Translated texts from TranslationConfig replace the resource
                            // defaults when they are non-empty.
                            if (!string.IsNullOrEmpty(m_oAppObject.TranslationConfig.TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote))
                            {
                                defaultMessage = m_oAppObject.TranslationConfig.TheVersionsOfTheQuoteOnTheServerAndClientAreNotSynchronizedItIsPossibleThatTheQuoteIsOutOfDateUpdateTheQuoteToGetTheLatestDataFromTheServerDoYouStillWantToFaxTheQuote;
                            }
                            if (!string.IsNullOrEmpty(m_oAppObject.TranslationConfig.QuoteNotSynchronized))
                            {
                                defaultTitle = m_oAppObject.TranslationConfig.QuoteNotSynchronized;
                            }
                            // Any answer other than OK cancels the fax. The dialog stays open with
                            // its current selection.
                            if (ZALDETIABox.Show(defaultMessage, defaultTitle, MessageBoxButtons.OKCancel, SystemIcons.Exclamation) != DialogResult.OK)
                            {
                                bReportSelected = false;
                            }
                        }
                    }

                    if (bReportSelected)
                    {
                        if (m_bUseActiveReports)
                        {
                            oActiveReport = ((ActiveReport)listReports.SelectedItem);

                            //If this is production paper work, the report needs to be retrived from scheduler rama
                            if (oActiveReport.ScheduleID != 0)
                            {
                                m_oActiveReport = this.GetProductionReport(oActiveReport);
                                if (m_oActiveReport == null)
                                {
                                    this.m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
                                    Cursor = Cursors.Default;
                                    ZALDETIABox.Show(CenterpointUIResources.Strings.TheReportSelectedForTheCurrentQuoteHasNoData, CenterpointUIResources.Strings.Validation);
                                }
                                else
                                {
                                    bPrintReport = false;
                                    // bFaxReport with bPrintReport false tells the caller to send
                                    // the report instead of printing it.
                                    bFaxReport = true;
                                    sReportName = oActiveReport.Name;
                                    m_sReportID = oActiveReport.ID;

                                    this.DialogResult = DialogResult.OK;
                                }
                            }
                            else
                            {
                                if (oActiveReport.ReportOptionsXml != null && oActiveReport.ReportOptionsXml.Length > 0)
                                {
                                    FormReportOptions oRepOp = new FormReportOptions(this.Icon
                                        , oActiveReport.ID
                                        , oActiveReport.ReportOptionsXml
                                        , m_oAppObject);

                                    if (oRepOp.HasOptions)
                                    {
                                        oRepOp.ShowDialog(this);
                                        if (oRepOp.DialogResult == DialogResult.Cancel)
                                        {
                                            this.DialogResult = DialogResult.None;
                                        }
                                        else if (oRepOp.DialogResult == DialogResult.OK)
                                        {
                                            m_oReportOptions = oRepOp.AvailableReportOptions;
                                            sReportName = oActiveReport.Name;
                                            m_sReportID = oActiveReport.ID;
                                            m_sReportDefinition = oActiveReport.Definition;
                                            m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                            LayoutType = oActiveReport.LayoutType;
                                            ScriptReferences = oActiveReport.ScriptReferences;
                                            bPrintReport = false;
                                            bFaxReport = true;
                                            this.DialogResult = DialogResult.OK;
                                        }
                                    }
                                    else
                                    {
                                        m_oReportOptions = oRepOp.AvailableReportOptions;
                                        sReportName = oActiveReport.Name;
                                        m_sReportID = oActiveReport.ID;
                                        m_sReportDefinition = oActiveReport.Definition;
                                        m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                        LayoutType = oActiveReport.LayoutType;
                                        ScriptReferences = oActiveReport.ScriptReferences;
                                        bPrintReport = false;
                                        bFaxReport = true;
                                        this.DialogResult = DialogResult.OK;
                                    }
                                }
                                else
                                {
                                    sReportName = oActiveReport.Name;
                                    m_sReportID = oActiveReport.ID;
                                    m_sReportDefinition = oActiveReport.Definition;
                                    m_sRecordSetPattern = oActiveReport.RecordSetPattern;
                                    LayoutType = oActiveReport.LayoutType;
                                    ScriptReferences = oActiveReport.ScriptReferences;
                                    bPrintReport = false;
                                    bFaxReport = true;
                                    this.DialogResult = DialogResult.OK;
                                }

                            }

                        }
                        else
                        {
                            oReport = (Report)listReports.SelectedItem;
                            sReportName = oReport.Name;
                            m_sReportID = oReport.ID.ToString();
                            bPrintReport = false;
                            bFaxReport = true;
                            this.DialogResult = DialogResult.OK;
                        }
                    }

                }
                this.m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
                Cursor = Cursors.Default;
            }
            else
            {
                this.m_CurrentSelectedQuotePrintHeader = cbQuoteHeaders.SelectedItem as QuotePrintHeader;
                Cursor = Cursors.Default;
                ZALDETIABox.Show(CenterpointUIResources.Strings.FaxingIsNotSupportedForMultipleQuotes, CenterpointUIResources.Strings.Error, MessageBoxButtons.OK);
            }


        }

        /// <summary>
        /// Switching tabs changes which buttons apply, so the button state is recomputed.
        /// </summary>
        private void tcBoth_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateButtons();
        }


        /// <summary>
        /// Sets up the Multi Quote screens
        /// </summary>
        /// <param name="CurrentQuote"></param>
        private void ShowMultiQuote(clsQuotation CurrentQuote)
        {
            // Without multi-quote permission, only the single panel is shown. With it, both tabs
            // are shown only for a quote that has line items and may be printed given its status.
            // In every other case only the multi panel is shown.
            if(m_bMultiQuoteSecurity)
            {
                this.pnlMulti.Visible = true;
                this.pnlMulti.Dock = DockStyle.Fill;

                if(CurrentQuote != null && CurrentQuote.LineItemMasterCount() > 0)
                {
                    //If Completed or Pending (and security set to only print orders) then go to single quote.  Else go to multi quote.
                    if(CurrentQuote.Status != QuoteStatus.PENDING || (CurrentQuote.Status == QuoteStatus.PENDING &&
                        m_oAppObject.AppConfig.AllowPrintingOfPendingOrders))
                    {
                        this.pnlSingle.Visible = true;
                        tcBoth.Visible = true;

                        // The panels are moved into the tab pages so the same lists and
                        // description boxes serve the tabbed layout.
                        this.pnlSingle.Parent = tpSingle;
                        this.pnlSingle.Dock = DockStyle.Fill;
                        this.pnlMulti.Parent = tpMulti;

                        this.tcBoth.Parent = this.pnlBase;
                        this.tcBoth.Dock = DockStyle.Fill;
                    }
                    else
                    {
                        this.pnlMulti.Parent = this.pnlBase;
                        // SelectedTab is set even when only one panel is shown, because the click
                        // handlers and UpdateButtons pick the list and quote scope from it.
                        this.tcBoth.SelectedTab = this.tpMulti;
                    }
                }
                else
                {
                    this.pnlMulti.Parent = this.pnlBase;
                    this.tcBoth.SelectedTab = this.tpMulti;
                }



            }
            else
            {
                this.pnlSingle.Visible = true;
                this.pnlSingle.Parent = this.pnlBase;
                this.pnlSingle.Dock = DockStyle.Fill;
                // This keeps the handlers on the current-quote list when the multi-quote layout is
                // not offered.
                this.tcBoth.SelectedTab = this.tpSingle;
            }
        }


        private void listReports_DoubleClick(object sender, EventArgs e)
        {
            // The double-click follows whichever button is the current AcceptButton: OK by
            // default, or fax when DefaultToEmail was requested.
            this.AcceptButton.PerformClick();

        }

        private void SelectReport_Shown(object sender, EventArgs e)
        {
            // Setting TopMost and then clearing it brings the dialog in front of other windows
            // without keeping it on top.
            this.TopMost = true;
            this.TopMost = false;
        }
        /// <summary>
        /// This method loads all the Quote Print Header a User has permission for and Defaults selected one
        /// </summary>
        private void LoadQuotePrintHeader()
        {
            //Change #8803 - save headers locally
            QuotePrintHeaderList listRapper = null;
            // Headers are read from the server first.
            listRapper= ZALDETIA.UserManagement.ClassLibrary.CreateDataAccess(m_oAppObject.AppConfig, m_oUser).GetQuotePrintHeaders( m_oUser.UserID, true);

            // When the server returns headers while online, they are also stored locally so they
            // remain available offline.
            if (listRapper.Count > 0 && m_oAppObject.NetworkIsAvailable && m_oAppObject.LocalDataAccess!= null)
            {
                m_oAppObject.LocalDataAccess.AddQuoteHeaders(listRapper, null);
            }
            else if (listRapper.Count == 0 && m_oAppObject.NetworkIsAvailable == false)
            {
                // An empty list while offline falls back to the locally stored headers.
                listRapper = m_oAppObject.LocalDataAccess.GetQuotePrintHeaders(m_oUser.UserID);
            }
             
            if (listRapper.Count > 0)
            {
                // Headers are sorted by RealName with string.CompareTo, which follows the current
                // culture's ordering.
                listRapper.Sort(
                       delegate(QuotePrintHeader p1, QuotePrintHeader p2)
                       { return p1.RealName.CompareTo(p2.RealName); });

                foreach(QuotePrintHeader header in listRapper)
                {
                    this.cbQuoteHeaders.Items.Add(header);
                    // If several headers are marked as default, the last one in sorted order ends
                    // up selected.
                    if (header.Default)
                    {
                        this.cbQuoteHeaders.SelectedItem = header;
                    }
                }
            }
                // "None" is a plain string entry, added once and after the real headers, so it is
                // always last.
                if (!cbQuoteHeaders.Items.Contains("None"))
                {
                    this.cbQuoteHeaders.Items.Add("None");
                }

            // Without a default header, index 0 is chosen: the first header alphabetically, or
            // "None" when there are no headers.
            if (cbQuoteHeaders.SelectedItem == null)
            {
                cbQuoteHeaders.SelectedIndex=0;                 
            }


            // Managing headers needs both the permission and a network connection. Without either,
            // the group stays visible only when there are headers to choose from.
            if (!m_oUser.ValidateSecurity("AddorEditQuotePrintHeaders") || !m_oAppObject.NetworkIsAvailable)
            {
                this.btnManageQuoteHeader.Visible = false;

                if (listRapper.Count==0)
                {
                    this.gpQuoteHeader.Visible = false;
                    this.m_bShowQuotePrintHeader = false;
                }
                else
                {
                    this.m_bShowQuotePrintHeader = true;
                }
            }
            else
            {
                this.m_bShowQuotePrintHeader = true;
            }

        }

        /// <summary>
        /// This shrinks the form by the height of each hidden section and moves the controls below
        /// it up. For example, a 30 px language panel and a 50 px header group shorten the form by
        /// 80 px, move the buttons up 80 px and the header group up 30 px. A second call would
        /// shrink the form again.
        /// </summary>
        private void ProcessUILogic()
        {
            if (!this.m_bShowLanguage)
            {
                this.Height -= this.pnlLanguageSelect.Height;
                this.pnlButtons.Top -= this.pnlLanguageSelect.Height;
                // The header group sits below the language panel, so it moves only by the language
                // panel's height.
                this.gpQuoteHeader.Top -= this.pnlLanguageSelect.Height;
            }

            if (!this.m_bShowQuotePrintHeader)
            {
                this.Height -= this.gpQuoteHeader.Height;
                this.pnlButtons.Top -= this.gpQuoteHeader.Height;
            }
        }

        private void btnManageQuoteHeader_Click(object sender, EventArgs e)
        {
            using (FormQuotePrintHeader frm = new FormQuotePrintHeader())
            {
                frm.Initialize(this.Icon, m_oAppObject, m_oUser, null, false, true, null);
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    // The list is rebuilt from the manage dialog's headers only when that dialog
                    // returns OK.
                    cbQuoteHeaders.Items.Clear();
                    frm.QuotePrintHeaders.Sort(
                       delegate(QuotePrintHeader p1, QuotePrintHeader p2)
                       { return p1.RealName.CompareTo(p2.RealName); });
                    // Only headers related to the current user and not marked for removal are
                    // kept.
                    List<QuotePrintHeader> lstItems = frm.QuotePrintHeaders.FindAll(qph => qph.RelatedUsers.Contains(m_oUser.UserID) && qph.Action != QuotePrintHeaderAction.Delete); // only keep what the user is related to
                    foreach (QuotePrintHeader header in lstItems)
                    {
                        this.cbQuoteHeaders.Items.Add(header);
                        if (header.Default)
                        {
                            this.cbQuoteHeaders.SelectedItem = header;
                        }
                    }
                    
                }
                // Because the list was cleared, "None" has to be added back after the rebuilt
                // headers.
                if (!cbQuoteHeaders.Items.Contains("None"))
                {
                    this.cbQuoteHeaders.Items.Add("None");
                }
            }
        }

        private void butSign_Click(object sender, EventArgs e)
        {
            // The flag is set before the OK flow runs, so the caller sees SignReport together with
            // the chosen report.
            this.bSignReport = true;
            try
            {
                // Signing reuses the OK selection logic. That logic reads the active tab, and the
                // sign button is only enabled on the current-quote tab.
                BtnOK_Click(sender, e);
            }
            finally
            {
                // If the OK flow did not accept a report (no data, options cancelled, or an
                // exception), the sign request is withdrawn so a later choice is not signed by
                // mistake.
                if (this.DialogResult != DialogResult.OK)
                {
                    this.bSignReport = false;
                }
            }
        }
    }


}
