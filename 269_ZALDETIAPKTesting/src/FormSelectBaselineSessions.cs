/*
 * Loads baseline session records, merges them into one display row per test session, and lists
 * those rows newest first in an iGrid whose check column shows which sessions are their own
 * baseline. Initialize runs from the constructor and builds m_CustomDisplayRows, which
 * btnAccept_Click reads again by session ID to compare each checkbox with the stored baseline
 * state. On accept, OverlapCheck first rejects any group ID shared by two checked sessions.
 * Otherwise newly checked sessions may have their PK test cases updated through UpdatePKTestCases
 * and are then saved as baselines, and unchecked ones are cleared.
 */
namespace ZALDETIA.PKTesting
{
    #region USING DIRECTIVES
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.ApplicationObject;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using System.Windows.Forms;
    using TenTec.Windows.iGridLib;
    using ZALDETIA.PKTesting.PKTestingResources;
    #endregion
    /// <summary>
    /// The form allows the users to select which test sessions are used as baselines
    /// </summary>
    public class FormSelectBaselineSessions : Form
    {
        #region INSTANCE FIELDS
        /// <summary>
        /// Created in the constructor and pointed at a topic in the help file, so the form's
        /// title-bar help button opens that topic.
        /// </summary>
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Column keys that must match the Key values given to the column patterns in
        /// InitializeComponent, because AddSessionRow and btnAccept_Click look up cells by these
        /// strings.
        /// </summary>
        private const string COLKEY_LABEL = "LABEL";
        private const string COLKEY_ID = "ID";
        private const string COLKEY_TIME = "TIME";
        private const string COLKEY_DATE = "DATE";
        private const string COLKEY_GROUPS = "GROUPS";
        private const string COLKEY_TESTCASE = "TESTCASES";
        private const string COLKEY_SELECTED = "SELECTED";
        private const string COLKEY_PKVERSION = "PKVERSION";

        /// <summary>
        /// Row templates cloned from the grid's default row in Initialize, each given its own new
        /// cell style object instead of the default row's.
        /// </summary>
        private iGRowPattern m_oGroupRowPattern;
        private iGRowPattern m_oSessionRowPattern;

        /// <summary>
        /// Raw records, possibly several per session; m_CustomDisplayRows is a LINQ query that is
        /// never materialised, so each enumeration regroups this list and builds new
        /// BaseLineDataDisplay objects.
        /// </summary>
        private BaseLineDataList m_oBaseLineDataList;
        private IEnumerable<BaseLineDataDisplay> m_CustomDisplayRows;

        private clsApplicationObject m_oAppObject;

        private System.ComponentModel.IContainer components;
        private Button btnAccept;
        private Panel pnlButtons;
        private Button btnCancel;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private Panel pnlLanguages;
        private GroupBox gbSessions;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private iGrid iGridMembership;
        private iGCellStyle iGridMembershipCol1CellStyle;
        private iGColHdrStyle iGridMembershipCol1ColHdrStyle;
        private iGCellStyle iGridMembershipCol1CellStyle1;
        private iGColHdrStyle iGridMembershipCol1ColHdrStyle1;
        private iGCellStyle iGridMembershipCol2CellStyle;
        private iGColHdrStyle iGridMembershipCol2ColHdrStyle;
        private iGColHdrStyle iGridMembershipCol3ColHdrStyle;
        private iGCellStyle iGridMembershipCol4CellStyle;
        private iGColHdrStyle iGridMembershipCol4ColHdrStyle;
        private iGCellStyle iGridMembershipCellStyleR0C1;
        private iGCellStyle iGridMembershipCellStyleR0C2;
        private iGCellStyle iGridMembershipCol3CellStyle;
        private iGCellStyle iGridMembershipCol5CellStyle;
        private iGColHdrStyle iGridMembershipCol5ColHdrStyle;
        private iGCellStyle iGridMembershipCol6CellStyle;
        private iGColHdrStyle iGridMembershipCol6ColHdrStyle;
        private iGCellStyle iGridMembershipCol7CellStyle;
        private iGColHdrStyle iGridMembershipCol7ColHdrStyle;

        /// <summary>
        /// Replaced in the constructor by the localized Strings.All text; rows whose test cases
        /// cover every test case of their groups show this text instead of an ID list.
        /// </summary>
        private string m_sAllTestCases = "ALL";
        #endregion
        #region CONSTRUCTOR
        /// <summary>
        /// Order matters: the help provider is set up after the controls exist, and m_oAppObject
        /// and the localized "All" text are set before Initialize, which uses both.
        /// </summary>
        public FormSelectBaselineSessions(clsApplicationObject oAppObject)
        {
            // A null application object returns before InitializeComponent, so the form has no
            // controls and no data.
            if (oAppObject == null) return;

            InitializeComponent();

            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

            //Help Button on the Form will appear ONLY IF Max and Min Box have been disabled
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = oAppObject;
            m_sAllTestCases = Strings.All;

            Initialize();
        }
        #endregion
        #region INSTANCE METHODS
        /// <summary>
        /// Clears the grid, fetches baseline records, merges them per session and adds one grid row
        /// each, inside BeginUpdate/EndUpdate so the grid redraws once.
        /// </summary>
        private void Initialize()
        {
            iGridMembership.BeginUpdate();
            iGridMembership.Rows.Clear();

            m_oGroupRowPattern = iGridMembership.DefaultRow.Clone();
            m_oGroupRowPattern.CellStyle = new iGCellStyle();

            m_oSessionRowPattern = iGridMembership.DefaultRow.Clone();
            m_oSessionRowPattern.CellStyle = new iGCellStyle();

            m_oBaseLineDataList = m_oAppObject.PKTestDataAccess.GetBaseLineSessionInfo();

            // With no records m_CustomDisplayRows stays null, and accepting then just closes the
            // form.
            if (m_oBaseLineDataList.Count() > 0)
            {
                // Example: records for session 7 with test cases 3, 4 and 3 in group 2 give
                // TestCaseID "3,4" and TestGroupID "2", since ids are made distinct before being
                // joined with commas. Label, session ID, date and BaseLineSessionID come from the
                // group's first record. Aggregate without a seed is valid here because every group
                // holds at least one record.
                m_CustomDisplayRows = m_oBaseLineDataList.GroupBy(data => data.TestSessionID)
                                                            .Select(g => new BaseLineDataDisplay {
                                                                BaseLineSessionID = g.Select(c => c.BaseLineSessionID).FirstOrDefault(),
                                                                SessionLabel = g.Select(c => c.SessionLabel).FirstOrDefault().ToLower().ToTitleCase(),
                                                                TestCaseID = g.Select(c => c.TestCaseID.ToString()).Distinct().Aggregate((c1, c2) => c1 + "," + c2),
                                                                PKTestCaseList = g.Select(c => c.TestCaseID).Distinct().ToList(),
                                                                TestGroupID = g.Select(c => c.TestGroupID.ToString()).Distinct().Aggregate((c1, c2) => c1 + "," + c2),
                                                                PKTestGroupList = g.Select(c => c.TestGroupID).Distinct().ToList(),
                                                                TestSessionID = g.Select(c => c.TestSessionID).FirstOrDefault(),
                                                                TestSessionRunDateTime = g.Select(c => c.TestSessionRunDateTime).FirstOrDefault(),
                                                                PKVersions = g.Select(c => c.PKVersion).Distinct().ToList()
                                                                            });

                // Counts are keyed by the comma-joined group string, such as "2" or "2,5", and the
                // lookup below uses that same string.
                Dictionary<string, int> testCaseGroupCounts = m_oAppObject.PKTestDataAccess.GetTestCaseCount(m_CustomDisplayRows.Select(row => row.TestGroupID).ToArray());
                foreach (var row in m_CustomDisplayRows.OrderByDescending(obj => obj.TestSessionRunDateTime))
                {
                    // Placeholder only; TryGetValue overwrites it.
                    int existingTestCaseCount = -1;
                    int currentTestCaseCount = row.TestCaseID.Split(',').Count();

                    // Example: if group "2" has 2 test cases and the row lists "3,4", both counts
                    // are 2 and the row shows "All".
                    if (testCaseGroupCounts.TryGetValue(row.TestGroupID, out existingTestCaseCount) && currentTestCaseCount.Equals(existingTestCaseCount))
                    {
                        row.TestCaseID = m_sAllTestCases;
                    }
                    // An ID of -1 is shown as Strings.NotApplicable. These changes reach only the
                    // objects of this enumeration, so the accept handler still sees the raw ID
                    // lists.
                    if (row.TestCaseID.Split(',').Any(s => s.Equals("-1")))
                    {
                        row.TestCaseID = row.TestCaseID.Replace("-1", Strings.NotApplicable);
                    }
                    if (row.TestGroupID.Split(',').Any(s => s.Equals("-1")))
                    {
                        row.TestGroupID = row.TestGroupID.Replace("-1", Strings.NotApplicable);
                    }

                    AddSessionRow(row);
                }

            }
            iGridMembership.EndUpdate();
        }
        /// <summary>
        /// Fills one grid row from a display row; the check cell starts true when the session is
        /// its own baseline.
        /// </summary>
        private void AddSessionRow(BaseLineDataDisplay baseLineDataDisplay)
        {
            iGRow oSessionRow = iGridMembership.Rows.Add(m_oGroupRowPattern);

            oSessionRow.Cells[COLKEY_LABEL].Value = baseLineDataDisplay.SessionLabel;
            oSessionRow.Cells[COLKEY_ID].Value = baseLineDataDisplay.TestSessionID;
            oSessionRow.Cells[COLKEY_TIME].Value = baseLineDataDisplay.TestSessionRunDateTime.ToShortTimeString();
            oSessionRow.Cells[COLKEY_DATE].Value = baseLineDataDisplay.TestSessionRunDateTime.ToShortDateString();
            oSessionRow.Cells[COLKEY_GROUPS].Value = baseLineDataDisplay.TestGroupID;
            oSessionRow.Cells[COLKEY_TESTCASE].Value = baseLineDataDisplay.TestCaseID;
            oSessionRow.Cells[COLKEY_SELECTED].Value = baseLineDataDisplay.BaseLineSessionID == baseLineDataDisplay.TestSessionID;
            // PKVersions comes from a non-empty group, so Aggregate always has at least one value
            // to join.
            oSessionRow.Cells[COLKEY_PKVERSION].Value = baseLineDataDisplay.PKVersions.Select(i => i.ToString()).Aggregate((c1, c2) => c1 + "," + c2);

            //an item can only be baselined if it is a group or a time point, or we are initially selecting the item.
            if (baseLineDataDisplay.TestCaseID != m_sAllTestCases &&
                baseLineDataDisplay.BaseLineSessionID != baseLineDataDisplay.TestSessionID)
            {
                // Only rows listing specific test cases that are not yet baselines get the check
                // cell enabled here; other rows keep whatever the row pattern sets.
                oSessionRow.Cells[COLKEY_SELECTED].Enabled = iGBool.True;
            }
        }

        //Accepting the check changes to the Session. May include updating selected items and unselected items.
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Sorts each grid row into "newly checked", "newly unchecked" or unchanged by
            // comparing its checkbox with the stored baseline state, checks the whole checked set
            // for overlaps, then saves.
            Dictionary<int, BaseLineDataDisplay> oSelectedBaseLines = new Dictionary<int, BaseLineDataDisplay>();
            List<BaseLineDataDisplay> SelectedDataToUpdate = new List<BaseLineDataDisplay>();
            List<BaseLineDataDisplay> UnselectedDataToUpdate = new List<BaseLineDataDisplay>();
            List<BaseLineDataDisplay> AllSelectedDataToUpdate = new List<BaseLineDataDisplay>();
            Dictionary<int, bool> UpdatePKTestCaseResults = new Dictionary<int, bool>();

            int SelectedTestCaseCount = 0;
            int SelectedTestGroupCount = 0;

            if (m_CustomDisplayRows != null)
            {
                // Enumerating the query again gives fresh objects holding raw comma-separated IDs,
                // not the "All" or Not Applicable text shown in the grid. Keys are unique because
                // the query groups by TestSessionID, so ToDictionary cannot meet a duplicate.
                oSelectedBaseLines = m_CustomDisplayRows.ToDictionary(g => g.TestSessionID, g => g); //add the current baseline list to the dictionary.

                //setup dictionaries for selected and unselected baseline lists
                foreach (iGRow row in iGridMembership.Rows)
                {
                    // Rows with an empty ID cell are skipped.
                    if (row.Cells[COLKEY_ID].Value != null)
                    {
                        int iTestSessionID = (int)row.Cells[COLKEY_ID].Value;
                        bool bSelected = (bool)row.Cells[COLKEY_SELECTED].Value;
                        if (oSelectedBaseLines.ContainsKey(iTestSessionID))
                        {
                            BaseLineDataDisplay oSelectedBaseLine = oSelectedBaseLines[iTestSessionID]; //oSelectedBaseLines was created with baselines that were shown in the form's IGrid.
                            // A baseline that was unchecked goes to the removal list. A session
                            // that was checked newly goes to the save list, and its test case and
                            // group counts are added for the confirmation prompt. Unchanged rows
                            // go to neither list.
                            bool bIsBaseLine = oSelectedBaseLine.BaseLineSessionID == oSelectedBaseLine.TestSessionID;
                            oSelectedBaseLine.TestCaseID.Split(',');

                            if (bIsBaseLine && !bSelected)
                            {
                                UnselectedDataToUpdate.Add(oSelectedBaseLine);
                            }
                            else if (!bIsBaseLine && bSelected) //baseline has been selected but was not selected before
                            {
                                SelectedDataToUpdate.Add(oSelectedBaseLine);
                                SelectedTestCaseCount += oSelectedBaseLine.PKTestCaseList.Count;
                                SelectedTestGroupCount += oSelectedBaseLine.PKTestGroupList.Count;
                            }           
                        }
                        // AllSelectedDataToUpdate is needed to see if the proposed change would cause an overlap.
                        //This preserves those in the form that are currently set as baselines that have not been changed.
                        //This prevents a false positive overlap. 
                        if (bSelected)
                        {
                            AllSelectedDataToUpdate.Add(oSelectedBaseLines[iTestSessionID]);
                        }
                    }
                }
                // On an overlap the form stays open and nothing is saved, including removals.
                if (!OverlapCheck(AllSelectedDataToUpdate))
                {
                    return; // user has been warned of the overlap. user must decide how to proceed. 
                }

                //begin updating
                if (SelectedDataToUpdate.Count > 0)
                {
                    // Becomes true for each session that will actually be saved in the loop below.
                    bool doAnyUpdatesWork = false;

                    // Records a No answer; for sessions with no entry in UpdatePKTestCaseResults
                    // it decides whether they are still saved.
                    bool noUpdateTestcases = false;
                    
                    //asks user about updating multiple test cases based on if multiple rows are selected
                    switch (MessageBox.Show(string.Format(Strings.UpdatingManyTestCases + Environment.NewLine + Environment.NewLine +
                        Strings.AcceptBaselineYes + Environment.NewLine + Environment.NewLine +Strings.AcceptBaselineNo +
                        Environment.NewLine + Environment.NewLine + Strings.AcceptBaselineCancel,
                        SelectedTestCaseCount, SelectedTestGroupCount), Strings.UpdateBaselinesPK, MessageBoxButtons.YesNoCancel))
                    {
                        // Yes updates test cases first, No saves the baselines without updating,
                        // and Cancel returns with the form open and nothing saved.
                        case DialogResult.Yes:
                            UpdatePKTestCaseResults = UpdatePKTestCases(SelectedDataToUpdate);
                            break;
                        case DialogResult.No:
                            noUpdateTestcases = true;
                            break;
                        case DialogResult.Cancel:
                            return;
                        default:
                            break;
                    }
                    // Sessions whose update failed are saved only if the user agrees to continue.
                    // Sessions with no recorded result are saved only after a No answer. Example:
                    // after Yes with three sessions, a cancel at the second session's version
                    // prompt leaves the second and third without results, so neither is saved.
                    foreach (var session in SelectedDataToUpdate)
                    {
                        doAnyUpdatesWork = true;

                        //Do testcase backup and check.
                        if (UpdatePKTestCaseResults.ContainsKey(session.TestSessionID))
                        {
                            if (!UpdatePKTestCaseResults[session.TestSessionID])
                            {
                                if (MessageBox.Show(string.Format
                                    ("You did not finish updating the PK Test Cases for group number {0}. Would you like to continue setting the Test Cases as baselines?",
                                    session.TestGroupID), this.Text, MessageBoxButtons.YesNo) == DialogResult.No)
                                {
                                    doAnyUpdatesWork = false;
                                }
                            }
                        }
                        else
                        {
                            doAnyUpdatesWork = noUpdateTestcases;
                        }
                        if (doAnyUpdatesWork)
                        {
                            // The raw test case IDs of the session are stored against its ID.
                            m_oAppObject.PKTestDataAccess.SetBaseLineSessionInfo(session.TestSessionID, session.TestCaseID.Split(','));
                        }
                    }
                }
                //remove all the rows that have been unselected.
                foreach (var session in UnselectedDataToUpdate)
                {
                    // Removals run whether or not any new selections were saved, but not after
                    // Cancel or an overlap.
                    m_oAppObject.PKTestDataAccess.SetBaseLineSessionInfo(-1, session.TestCaseID.Split(',')); //-1 id means to delete the baseline.
                }
            }
            // Also reached when nothing was loaded.
            this.Close();
        }
        /// <summary>
        /// For each session, opens the PK test case updater on its test case list using the highest
        /// PK version and records the result by session ID. Choosing Cancel at the multiple-version
        /// prompt ends the loop, so that session and all later ones get no entry. A repeated
        /// session ID keeps its first result.
        /// </summary>
        private Dictionary<int, bool> UpdatePKTestCases(List<BaseLineDataDisplay> BaselineDataToUpdate)
        {
            Dictionary<int, bool> UpdateResults = new Dictionary<int, bool>();
            foreach (BaseLineDataDisplay n in BaselineDataToUpdate)
            {
                bool bUpdateResult = false;
                // Safe to call Max because PKVersions comes from a non-empty group.
                int iPKVersions = n.PKVersions.Max();
                if (n.PKVersions.Count > 1 && DialogResult.Cancel == MessageBox.Show(string.Format(Strings.MultiplePKVersions, iPKVersions), Strings.UpdateBaselinesPK, MessageBoxButtons.OKCancel))
                {
                    break; //exit the for loop to go to the next step.
                }
                else
                {
                    var frmUpdateTestCases = new UpdatePKTestCases(this.Icon, m_oAppObject, false, true, iPKVersions, true);
                    bUpdateResult = frmUpdateTestCases.UpdateTestCases(n.PKTestCaseList);
                }


                if (!UpdateResults.ContainsKey(n.TestSessionID))
                {
                    UpdateResults.Add(n.TestSessionID, bUpdateResult);
                }
            }
            return UpdateResults;
        }
        /// <summary>
        /// Pairs every checked session with each of its group IDs and groups the pairs by ID. Any
        /// ID held by more than one session adds a line listing those sessions. Example: sessions 5
        /// with "2,3" and 8 with "3" both checked give one line for group 3 naming both sessions,
        /// and the method returns false.
        /// </summary>
        private bool OverlapCheck(List<BaseLineDataDisplay> AllSelectedBaselines)
        {
            //Check if there will be an overlap in group ids because of the new updates.
            var GroupIDs = from oSelectedBaseLine in AllSelectedBaselines
                           from GrpID in oSelectedBaseLine.TestGroupID.Split(',')
                           select new { BaseLine = oSelectedBaseLine, GroupID = GrpID };

            StringBuilder OverlapMessage = new StringBuilder();

            foreach (var item in GroupIDs.GroupBy(s => s.GroupID))
            {
                if (item.Count() > 1)
                {
                    if (OverlapMessage.Length == 0)
                    {
                        OverlapMessage.Append("Error:");
                    }
                    OverlapMessage.Append(Environment.NewLine);
                    OverlapMessage.Append(string.Format(Strings.GroupIDPresentIn, item.Key));
                    int i = 0;
                    foreach (var found in item)
                    {
                        if (i++ != 0)
                        {
                            OverlapMessage.Append(",");
                        }
                        OverlapMessage.Append(string.Format(" {0} ({1})", found.BaseLine.SessionLabel, found.BaseLine.TestSessionID));
                    }
                }
            }

            // Any overlap shows the combined message and returns false, which makes
            // btnAccept_Click return without saving.
            if (OverlapMessage.Length > 0)
            {
                OverlapMessage.Append(Environment.NewLine);
                OverlapMessage.Append(Strings.BaselineChangesWillNotBeSaved);
                MessageBox.Show(OverlapMessage.ToString(), this.Text, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Closes without saving; the button's DialogResult is also set to Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        #endregion
        #region DESIGNER
        /// <summary>
        /// Disposes the designer container, then the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the grid columns in the order date, time, ID, label, PK version, groups, test
        /// cases, checked. Each column carries its COLKEY key, the date column sorts descending,
        /// and the checked column is a bool check cell. The single design-time row added here is
        /// removed by Rows.Clear in Initialize.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSelectBaselineSessions));
            iGColPattern iGColPattern1 = new iGColPattern();
            iGColPattern iGColPattern2 = new iGColPattern();
            iGColPattern iGColPattern3 = new iGColPattern();
            iGColPattern iGColPattern4 = new iGColPattern();
            iGColPattern iGColPattern5 = new iGColPattern();
            iGColPattern iGColPattern6 = new iGColPattern();
            iGColPattern iGColPattern7 = new iGColPattern();
            iGColPattern iGColPattern8 = new iGColPattern();
            iGRowPattern iGRowPattern1 = new iGRowPattern();
            iGCellPattern iGCellPattern1 = new iGCellPattern();
            iGCellPattern iGCellPattern2 = new iGCellPattern();
            iGCellPattern iGCellPattern3 = new iGCellPattern();
            iGCellPattern iGCellPattern4 = new iGCellPattern();
            iGCellPattern iGCellPattern5 = new iGCellPattern();
            iGCellPattern iGCellPattern6 = new iGCellPattern();
            iGCellPattern iGCellPattern7 = new iGCellPattern();
            iGCellPattern iGCellPattern8 = new iGCellPattern();
            iGCellPattern iGCellPattern9 = new iGCellPattern();
            this.iGridMembershipCol4CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol4ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol6CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol6ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol1CellStyle1 = new iGCellStyle(true);
            this.iGridMembershipCol1ColHdrStyle1 = new iGColHdrStyle(true);
            this.iGridMembershipCol1CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol1ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol7CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol7ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol2CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol2ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol5CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol5ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCol3CellStyle = new iGCellStyle(true);
            this.iGridMembershipCol3ColHdrStyle = new iGColHdrStyle(true);
            this.iGridMembershipCellStyleR0C2 = new iGCellStyle(true);
            this.iGridMembershipCellStyleR0C1 = new iGCellStyle(true);
            this.btnAccept = new Button();
            this.pnlButtons = new Panel();
            this.btnCancel = new Button();
            this.pnlLanguages = new Panel();
            this.gbSessions = new GroupBox();
            this.iGridMembership = new iGrid();
            this.dataGridViewTextBoxColumn1 = new DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new DataGridViewTextBoxColumn();
            this.pnlButtons.SuspendLayout();
            this.pnlLanguages.SuspendLayout();
            this.gbSessions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).BeginInit();
            this.SuspendLayout();
            // 
            // iGridMembershipCol4CellStyle
            // 
            this.iGridMembershipCol4CellStyle.ReadOnly = iGBool.False;
            resources.ApplyResources(this.iGridMembershipCol4CellStyle, "iGridMembershipCol4CellStyle");
            this.iGridMembershipCol4CellStyle.ValueType = typeof(DateTime);
            // 
            // iGridMembershipCol6CellStyle
            // 
            this.iGridMembershipCol6CellStyle.ReadOnly = iGBool.False;
            // 
            // iGridMembershipCol1CellStyle1
            // 
            this.iGridMembershipCol1CellStyle1.ReadOnly = iGBool.False;
            resources.ApplyResources(this.iGridMembershipCol1CellStyle1, "iGridMembershipCol1CellStyle1");
            this.iGridMembershipCol1CellStyle1.ValueType = typeof(int);
            // 
            // iGridMembershipCol1CellStyle
            // 
            this.iGridMembershipCol1CellStyle.ReadOnly = iGBool.False;
            resources.ApplyResources(this.iGridMembershipCol1CellStyle, "iGridMembershipCol1CellStyle");
            // 
            // iGridMembershipCol7CellStyle
            // 
            this.iGridMembershipCol7CellStyle.ReadOnly = iGBool.False;
            // 
            // iGridMembershipCol2CellStyle
            // 
            this.iGridMembershipCol2CellStyle.ReadOnly = iGBool.False;
            resources.ApplyResources(this.iGridMembershipCol2CellStyle, "iGridMembershipCol2CellStyle");
            // 
            // iGridMembershipCol5CellStyle
            // 
            this.iGridMembershipCol5CellStyle.ReadOnly = iGBool.False;
            // 
            // iGridMembershipCol3CellStyle
            // 
            resources.ApplyResources(this.iGridMembershipCol3CellStyle, "iGridMembershipCol3CellStyle");
            this.iGridMembershipCol3CellStyle.SingleClickEdit = iGBool.False;
            this.iGridMembershipCol3CellStyle.Type = iGCellType.Check;
            this.iGridMembershipCol3CellStyle.ValueType = typeof(bool);
            // 
            // iGridMembershipCellStyleR0C2
            // 
            this.iGridMembershipCellStyleR0C2.ValueType = typeof(DateTime);
            // 
            // iGridMembershipCellStyleR0C1
            // 
            this.iGridMembershipCellStyleR0C1.ValueType = typeof(int);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new EventHandler(this.btnAccept_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
            // 
            // pnlLanguages
            // 
            this.pnlLanguages.Controls.Add(this.gbSessions);
            resources.ApplyResources(this.pnlLanguages, "pnlLanguages");
            this.pnlLanguages.Name = "pnlLanguages";
            // 
            // gbSessions
            // 
            resources.ApplyResources(this.gbSessions, "gbSessions");
            this.gbSessions.Controls.Add(this.iGridMembership);
            this.gbSessions.Name = "gbSessions";
            this.gbSessions.TabStop = false;
            // 
            // iGridMembership
            // 
            resources.ApplyResources(this.iGridMembership, "iGridMembership");
            iGColPattern1.CellStyle = this.iGridMembershipCol4CellStyle;
            iGColPattern1.ColHdrStyle = this.iGridMembershipCol4ColHdrStyle;
            iGColPattern1.Key = COLKEY_DATE;
            iGColPattern1.MaxWidth = 125;
            iGColPattern1.MinWidth = 70;
            iGColPattern1.SortOrder = iGSortOrder.Descending;
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.AllowGrouping = false;
            iGColPattern2.CellStyle = this.iGridMembershipCol6CellStyle;
            iGColPattern2.ColHdrStyle = this.iGridMembershipCol6ColHdrStyle;
            iGColPattern2.Key = COLKEY_TIME;
            iGColPattern2.MaxWidth = 125;
            iGColPattern2.MinWidth = 70;
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            iGColPattern3.AllowGrouping = false;
            iGColPattern3.CellStyle = this.iGridMembershipCol1CellStyle1;
            iGColPattern3.ColHdrStyle = this.iGridMembershipCol1ColHdrStyle1;
            iGColPattern3.Key = COLKEY_ID;
            iGColPattern3.MaxWidth = 50;
            iGColPattern3.MinWidth = 25;
            resources.ApplyResources(iGColPattern3, "iGColPattern3");
            iGColPattern4.CellStyle = this.iGridMembershipCol1CellStyle;
            iGColPattern4.ColHdrStyle = this.iGridMembershipCol1ColHdrStyle;
            iGColPattern4.Key = COLKEY_LABEL;
            iGColPattern4.MinWidth = 60;
            resources.ApplyResources(iGColPattern4, "iGColPattern4");
            iGColPattern5.CellStyle = this.iGridMembershipCol7CellStyle;
            iGColPattern5.ColHdrStyle = this.iGridMembershipCol7ColHdrStyle;
            iGColPattern5.Key = COLKEY_PKVERSION;
            resources.ApplyResources(iGColPattern5, "iGColPattern5");
            iGColPattern6.AllowGrouping = false;
            iGColPattern6.CellStyle = this.iGridMembershipCol2CellStyle;
            iGColPattern6.ColHdrStyle = this.iGridMembershipCol2ColHdrStyle;
            iGColPattern6.Key = COLKEY_GROUPS;
            resources.ApplyResources(iGColPattern6, "iGColPattern6");
            iGColPattern7.AllowGrouping = false;
            iGColPattern7.CellStyle = this.iGridMembershipCol5CellStyle;
            iGColPattern7.ColHdrStyle = this.iGridMembershipCol5ColHdrStyle;
            iGColPattern7.Key = COLKEY_TESTCASE;
            resources.ApplyResources(iGColPattern7, "iGColPattern7");
            iGColPattern8.AllowGrouping = false;
            iGColPattern8.CellStyle = this.iGridMembershipCol3CellStyle;
            iGColPattern8.ColHdrStyle = this.iGridMembershipCol3ColHdrStyle;
            iGColPattern8.Key = COLKEY_SELECTED;
            iGColPattern8.MaxWidth = 60;
            iGColPattern8.MinWidth = 60;
            resources.ApplyResources(iGColPattern8, "iGColPattern8");
            this.iGridMembership.Cols.AddRange(new iGColPattern[] {
            iGColPattern1,
            iGColPattern2,
            iGColPattern3,
            iGColPattern4,
            iGColPattern5,
            iGColPattern6,
            iGColPattern7,
            iGColPattern8});
            this.iGridMembership.GroupBox.Visible = true;
            this.iGridMembership.Header.Height = ((int)(resources.GetObject("iGridMembership.Header.Height")));
            this.iGridMembership.Name = "iGridMembership";
            iGRowPattern1.TreeButton = iGTreeButtonState.Visible;
            iGCellPattern2.Style = this.iGridMembershipCellStyleR0C2;
            resources.ApplyResources(iGCellPattern2, "iGCellPattern2");
            resources.ApplyResources(iGCellPattern3, "iGCellPattern3");
            iGCellPattern4.Style = this.iGridMembershipCellStyleR0C1;
            resources.ApplyResources(iGCellPattern4, "iGCellPattern4");
            resources.ApplyResources(iGCellPattern5, "iGCellPattern5");
            resources.ApplyResources(iGCellPattern7, "iGCellPattern7");
            resources.ApplyResources(iGCellPattern9, "iGCellPattern9");
            this.iGridMembership.Rows.AddRange(new iGRowPattern[] {
            iGRowPattern1}, new iGCellPattern[] {
            iGCellPattern1,
            iGCellPattern2,
            iGCellPattern3,
            iGCellPattern4,
            iGCellPattern5,
            iGCellPattern6,
            iGCellPattern7,
            iGCellPattern8,
            iGCellPattern9});
            this.iGridMembership.RowSelectionInCellMode = iGRowSelectionInCellModeTypes.MultipleRows;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn1.FillWeight = 50F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn2.FillWeight = 50F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // FormSelectBaselineSessions
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.pnlLanguages);
            this.Controls.Add(this.pnlButtons);
            this.MaximizeBox = false;
            this.Name = "FormSelectBaselineSessions";
            this.ShowInTaskbar = false;
            this.pnlButtons.ResumeLayout(false);
            this.pnlLanguages.ResumeLayout(false);
            this.gbSessions.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
