/*
 * Builds a coverage map: it runs an external test harness that exports question and answer matrix
 * data to a temporary CSV file, then parses that file into window-set columns and answer mapping
 * rows. Next it walks the unit-configuration XML of each selected PK test and counts, per window
 * set, how often each answer is used, and writes the totals to a CSV file. Initialize must run
 * before the form is shown, because Load starts the background worker, which reads the fields
 * Initialize sets. The virtual-mode grid reads its cells from m_alDataRowInfo and repaints on each
 * worker progress report. Counts accumulate in the shared m_lMappings and m_arTestCaseCount across
 * all tests.
 */
namespace ZALDETIA.PKTesting {
    using System;
    using System.Drawing;
    using System.Diagnostics;
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Xml;
    using Microsoft.VisualBasic.FileIO;
    using System.Collections.Generic;
    using System.IO;
    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.NameValue;

    public class FormCoverageMapProcess : System.Windows.Forms.Form {
        #region Private WinForm Members
        private HelpProvider hpHelpProvider;
        /// <summary>Path to the htm help file, relative to the HHC file.</summary>
        private const string HELP_FILE_TOPIC = @"CenterPoint/PK_Test_Beds/PK_Tests_Form.htm";
        /// <summary>Name of the HHC help file.</summary>
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlItems;
        private System.Windows.Forms.DataGridView dgvCoverageMap;
        private System.Windows.Forms.DataGridViewTextBoxColumn colID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colGroup;
        private System.Windows.Forms.DataGridViewTextBoxColumn colName;
        private System.Windows.Forms.DataGridViewTextBoxColumn colStatus;
        private System.Windows.Forms.ImageList ilTabErrorImage;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.ImageList imageList1;
        private System.ComponentModel.BackgroundWorker backgroundWorker1;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        #endregion
        #region Private Variables
        /// <summary>
        ///   List of data rows/cells on the Grid.
        /// </summary>
        private List<DataRowInfo> m_alDataRowInfo;
        /// <summary>
        /// Holds the harness process only while it runs, so FormClosing can kill it and Activated
        /// can bring it to the front; the finally block in GetMatrixDataFromTestHarness disposes it
        /// and sets it back to null.
        /// </summary>
        private Process m_TestHarnessProcess;
        /// <summary>
        ///   List of unique window sets found in all tested PK pages.
        /// </summary>
        private NameIDList m_lWindowSetData;
        /// <summary>
        ///   Array containing how many test cases have each window set.
        /// </summary>
        private int[] m_arTestCaseCount;
        /// <summary>
        ///   List of unique question groups, questions and answers found in all
        ///   tested PK pages.
        /// </summary>
        private ConversionMappingRowList m_lMappings;
        /// <summary>
        ///   Reference to the Application Object.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        ///   List of PK test groups for filtering.
        /// </summary>
        private PKTestGroupList m_lPKTestGroups;
        /// <summary>
        ///   BrandID for filtering.
        /// </summary>
        private int m_iBrandID;
        /// <summary>
        ///   Coverage Map output file.
        /// </summary>
        private string m_sCoverageMapFile;
        #endregion

        #region Private Structures
        /// <summary>
        ///   Different statuses for a grid row.
        /// </summary>
        private enum DataRowStatus {
            Waiting,
            Processing,
            Successful,
            HardException,
            Skipped,
            /// <summary>
            /// Used only for grid row 0 while the harness export is in progress.
            /// </summary>
            RunningTestHarness
        }
        /// <summary>
        ///   Class containing information about a grid row.
        /// </summary>
        private class DataRowInfo {
            #region Constructors
            /// <summary>
            /// Group is left null, so row 0, which never gets a group, shows an empty group cell.
            /// </summary>
            public DataRowInfo() {
                this.Status = DataRowStatus.Waiting;
                this.Name = "";
                this.ErrorMessage = "";
            }
            #endregion

            #region Public Properties
            public int PKTestID { get; set; }
            public DataRowStatus Status { get; set; }
            public string Name { get; set; }
            public string Group { get; set; }
            public int BrandID { get; set; }
            public ConfiguratorTypes ConfiguratorType { get; set; }
            public ConfiguratorClasses ConfiguratorClass { get; set; }
            public string ErrorMessage { get; set; }
            #endregion

            #region Public Methods
            /// <summary>
            ///  This method will calculate the final status value for a line item
            ///  based on all of the values that the line item has.
            /// </summary>
            public void CalculateStatus() {
                // Replaces whatever status the row had, including Processing, so it is called only
                // after a row's work is finished: an empty ErrorMessage means Successful and any
                // text means HardException.
                DataRowStatus eStatus = DataRowStatus.Successful;
                if (!string.IsNullOrEmpty(this.ErrorMessage)) {
                    eStatus = DataRowStatus.HardException;
                }
                this.Status = eStatus;
            }
            #endregion
        }
        /// <summary>
        ///   Conversion mapping for each unique question on a PK screen.
        /// </summary>
        public class ConversionMappingRow {
            public string QuestionGroup { get; set; }
            public Guid QuestionGroupID { get; set; }
            public string Question { get; set; }
            public Guid QuestionID { get; set; }
            public string Answer { get; set; }
            public Guid AnswerID { get; set; }
            /// <summary>
            /// Both arrays have one slot per window-set column and share the indexes of
            /// m_lWindowSetData; they are sized when the row is parsed in BuildMatrixData.
            /// </summary>
            public bool[] Visible { get; set; }
            public int[] AnswerUsageCount { get; set; }
        }
        /// <summary>
        ///   List of conversion mapping rows.
        /// </summary>
        public class ConversionMappingRowList : List<ConversionMappingRow> {
            #region Public Methods
            /// <summary>
            /// The list is flat, one row per answer, so a group or question appears once for each
            /// of its answers; these lookups scan every row and return a new list, which is empty
            /// when nothing matches.
            /// </summary>
            public ConversionMappingRowList GetGroupList(Guid ID) {
                ConversionMappingRowList aList = new ConversionMappingRowList();
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.QuestionGroupID == ID) {
                        aList.Add(oRow);
                    }
                }
                return aList;
            }
            public ConversionMappingRowList GetGroupList(string name) {
                ConversionMappingRowList aList = new ConversionMappingRowList();
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.QuestionGroup == name) {
                        aList.Add(oRow);
                    }
                }
                return aList;
            }
            public ConversionMappingRowList GetQuestionList(Guid ID) {
                ConversionMappingRowList aList = new ConversionMappingRowList();
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.QuestionID == ID) {
                        aList.Add(oRow);
                    }
                }
                return aList;
            }
            /// <summary>
            /// Name lookups use exact, case-sensitive string equality.
            /// </summary>
            public ConversionMappingRowList GetQuestionList(string questionName) {
                ConversionMappingRowList aList = new ConversionMappingRowList();
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.Question == questionName) {
                        aList.Add(oRow);
                    }
                }
                return aList;
            }
            /// <summary>
            /// Returns the first row whose answer matches, or null when none does; the caller
            /// usually searches a list already narrowed to one question.
            /// </summary>
            public ConversionMappingRow GetAnswer(Guid ID) {
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.AnswerID == ID) {
                        return oRow;
                    }
                }
                return null;
            }
            public ConversionMappingRow GetAnswer(string answerName) {
                foreach (ConversionMappingRow oRow in this) {
                    if (oRow.Answer == answerName) {
                        return oRow;
                    }
                }
                return null;
            }
            #endregion
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Constructor. 
        /// </summary>
        public FormCoverageMapProcess() {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            // The help provider shows the topic page of the compiled help file when the user asks
            // for help on this form.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;

            //Provide a Help File
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }
        #endregion

        #region Initialize Method
        /// <summary>
        /// Stores the filters and the output path that the worker reads later, then fills the grid
        /// rows; OK stays disabled until RunWorkerCompleted sees a run that ended without an error
        /// and without being cancelled.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, PKTestGroupList pkTestGroups, int brandID, string coverageMapFile) {
            m_oAppObject = appObject;
            m_lPKTestGroups = pkTestGroups;
            m_iBrandID = brandID;
            m_sCoverageMapFile = coverageMapFile;

            LoadTable();
            btnOK.Enabled = false;
        }
        private void LoadTable() {
            m_alDataRowInfo = new List<DataRowInfo>();

            // Row 0 is a placeholder for the harness step and has PKTestID 0; every test row after
            // it is at index i + 1 in the worker loops.
            DataRowInfo newRow = new DataRowInfo();
            newRow = new DataRowInfo();
            newRow.PKTestID = 0;
            newRow.Status = DataRowStatus.RunningTestHarness;
            newRow.Name = PKTestingResources.Strings.ObtainPKDataFromMatrix;
            m_alDataRowInfo.Add(newRow);

            // Adds one row per test in every selected group, in group order, without checking
            // brand or configurator here; ProcessLineItems applies those filters.
            foreach (PKTestGroup oPKTestGroup in m_lPKTestGroups) {
                foreach (PKTest oPKTest in m_oAppObject.PKTestDataAccess.GetAllPKTestsLimitedInfo(oPKTestGroup.PKTestGroupID, false)) {
                    newRow = new DataRowInfo();
                    newRow.PKTestID = oPKTest.PKTestID;

                    newRow.Status = DataRowStatus.Waiting;
                    newRow.Group = oPKTestGroup.Name;
                    newRow.ConfiguratorType = oPKTestGroup.ConfiguratorType;
                    newRow.ConfiguratorClass = oPKTestGroup.ConfiguratorClass;
                    newRow.Group = oPKTestGroup.Name;
                    newRow.Name = oPKTest.Name;
                    newRow.BrandID = oPKTest.BrandID;
                    m_alDataRowInfo.Add(newRow);
                }
            }

            // The grid is in virtual mode, so setting RowCount is enough; cell text comes from
            // dgvCoverageMap_CellValueNeeded.
            this.dgvCoverageMap.RowCount = m_alDataRowInfo.Count;
        }
        /// <summary>
        /// Runs on the worker thread and only changes row state, reporting progress so the UI
        /// thread repaints; the percentage is always 100 because the value only triggers a refresh.
        /// </summary>
        private void ProcessLineItems(BackgroundWorker oWorker, DoWorkEventArgs e) {
            DataRowInfo oRowInfo;
            oRowInfo = m_alDataRowInfo[0];
            // When the harness export fails, row 0 shows the error, every test row is marked
            // Skipped, DialogResult is set to Cancel and no file is written.
            if (!GenerateMatrixData(oWorker)) {
                oRowInfo.ErrorMessage = PKTestingResources.Strings.QuestionAndAnswerDataCouldNotBeObtainedFromThePK;
                oRowInfo.Status = DataRowStatus.HardException;
                // Walks indexes 1 through Count - 1; for example, with 4 rows, i runs 0 to 2 and
                // touches rows 1, 2 and 3.
                for (int i = 0; i < m_alDataRowInfo.Count - 1; ++i) {
                    oRowInfo = m_alDataRowInfo[i + 1];
                    oRowInfo.Status = DataRowStatus.Skipped;
                }
                oWorker.ReportProgress(100);
                DialogResult = DialogResult.Cancel;
                return;
            }
            oRowInfo.CalculateStatus();
            oWorker.ReportProgress(100);

            // Cancellation is checked only between rows, so a row already being processed always
            // finishes.
            for (int i = 0; i < m_alDataRowInfo.Count - 1; ++i) {
                if (oWorker.CancellationPending) {
                    e.Cancel = true;
                    break;
                }

                oRowInfo = m_alDataRowInfo[i + 1];

                oRowInfo.Status = DataRowStatus.Processing;
                oWorker.ReportProgress(100);

                // The checks run in order and the first match wins, so only tests of the requested
                // brand with Blank configurator type and Blank class are processed; all others are
                // Skipped with a reason.
                if (oRowInfo.BrandID != m_iBrandID) {
                    oRowInfo.ErrorMessage = PKTestingResources.Strings.TestCaseBrandDoesNotMatch;
                    oRowInfo.Status = DataRowStatus.Skipped;
                } else if (oRowInfo.ConfiguratorType != ConfiguratorTypes.Blank) {
                    oRowInfo.ErrorMessage = oRowInfo.ConfiguratorType.ToString() + " " + PKTestingResources.Strings.IsNotValidConfigurator + "  " + PKTestingResources.Strings.TestCaseConfiguratorTypeDoesNotMatch;
                    oRowInfo.Status = DataRowStatus.Skipped;
                } else if (oRowInfo.ConfiguratorClass != ConfiguratorClasses.Blank) {
                    oRowInfo.ErrorMessage = PKTestingResources.Strings.TestCaseConfiguratorTypeDoesNotMatch;
                    oRowInfo.Status = DataRowStatus.Skipped;
                } else {
                    ProcessData(oRowInfo);
                    oRowInfo.CalculateStatus();
                }

                oWorker.ReportProgress(100);
            }
            // Checks again after the loop so that a cancel request arriving during the last row
            // still prevents the output file from being written.
            if (e.Cancel == false) {
                if (oWorker.CancellationPending) {
                    e.Cancel = true;
                    return;
                }

                WriteCoverageMap();
            }
        }
        /// <summary>
        ///  Builds the coverage map data for one test case, storing any
        ///  exception as the row's error message.
        /// </summary>
        /// <param name="rowInfo"></param>
        private void ProcessData(DataRowInfo rowInfo) {

            // An exception becomes the row's error text, which CalculateStatus then turns into
            // HardException, and the loop goes on to the next test. Counts already added before
            // the exception stay in the shared totals.
            try {
                BuildCoverageMap(rowInfo);
            }
            catch (Exception exp) {
                rowInfo.ErrorMessage = exp.ToString();
            }
        }
        /// <summary>
        /// Succeeds only when the harness left a non-empty file and parsing produced at least one
        /// window set and at least one mapping row.
        /// </summary>
        private bool GenerateMatrixData(BackgroundWorker oWorker) {
            bool bRVal = false;
            FileInfo oMatrixDataFile = GetMatrixDataFromTestHarness();
            if (oMatrixDataFile.Exists && oMatrixDataFile.Length > 0) {
                BuildMatrixData(oMatrixDataFile.FullName);
                bRVal = (m_lWindowSetData != null) && (m_lWindowSetData.Count > 0) && (m_lMappings != null) && (m_lMappings.Count > 0);
            }
            // The temporary file is deleted whether or not parsing produced usable data.
            oMatrixDataFile.Delete();
            return bRVal;
        }
        /// <summary>
        /// The arguments are, in order: user name, password, "local", brand ID, the numeric
        /// coverage-map execution mode, "hidelogin" and the temporary output path.
        /// Path.GetTempFileName creates an empty file, so if the harness writes nothing, the file
        /// has length 0 and GenerateMatrixData reports failure.
        /// </summary>
        private FileInfo GetMatrixDataFromTestHarness() {
            string sArgs = CommonFunctions.MakeArgumentStringValid(m_oAppObject.User.UserName);
            CommonFunctions.AddArgument(ref sArgs, m_oAppObject.User.Password);
            CommonFunctions.AddArgument(ref sArgs, "local");
            CommonFunctions.AddArgument(ref sArgs, m_iBrandID.ToString());
            CommonFunctions.AddArgument(ref sArgs, Convert.ToInt32(TestHarnessExecutionMode.CoverageMap).ToString());
            string sTempFile = Path.GetTempFileName();
            CommonFunctions.AddArgument(ref sArgs, "hidelogin");
            CommonFunctions.AddArgument(ref sArgs, sTempFile);

            try {
                // Blocks the worker thread until the harness exits; the field is set meanwhile so
                // the form's handlers can reach the running process.
                m_TestHarnessProcess = Process.Start(CommonFunctions.GetTestHarnessPath(), sArgs);
                m_TestHarnessProcess.WaitForExit();
            }
            finally {
                if (m_TestHarnessProcess != null) {
                    m_TestHarnessProcess.Dispose();
                    m_TestHarnessProcess = null;
                }
            }

            return new FileInfo(sTempFile);
        }
        /// <summary>
        /// Expected CSV layout: the first line is the header; columns 0 to 5 hold group name, group
        /// ID, question name, question ID, answer name and answer ID; column 6 onward has one
        /// column per window set.
        /// </summary>
        private void BuildMatrixData(string matrixFile) {
            bool bFirst = true;
            m_lWindowSetData = new NameIDList();
            m_lMappings = new ConversionMappingRowList();
            using (TextFieldParser oParser = new TextFieldParser(matrixFile)) {
                oParser.TextFieldType = FieldType.Delimited;
                oParser.SetDelimiters(",");
                while (!oParser.EndOfData) {
                    string[] arFields;
                    arFields = oParser.ReadFields();
                    if (bFirst) {
                        SetColumnNames(arFields);
                        bFirst = false;
                        // The per-window-set test counts can be sized only after the header has
                        // given the number of window sets.
                        m_arTestCaseCount = new int[m_lWindowSetData.Count];
                    } else if (!string.IsNullOrEmpty(arFields[5])) {
                        ConversionMappingRow oMappingRow = new ConversionMappingRow();
                        oMappingRow.QuestionGroup = arFields[0];
                        oMappingRow.QuestionGroupID = string.IsNullOrEmpty(arFields[1]) ? Guid.Empty : new Guid(arFields[1]);
                        oMappingRow.Question = arFields[2];
                        oMappingRow.QuestionID = string.IsNullOrEmpty(arFields[3]) ? Guid.Empty : new Guid(arFields[3]);
                        oMappingRow.Answer = arFields[4];
                        oMappingRow.AnswerID = string.IsNullOrEmpty(arFields[5]) ? Guid.Empty : new Guid(arFields[5]);
                        oMappingRow.AnswerUsageCount = new int[m_lWindowSetData.Count];
                        oMappingRow.Visible = new bool[m_lWindowSetData.Count];
                        // Data column i + 6 feeds slot i; for example, with 3 window sets, a row
                        // with text only in column 7 gets Visible {false, true, false}.
                        for (int i = 0; i < m_lWindowSetData.Count; ++i) {
                            int nCol = i + 6;
                            if (!string.IsNullOrEmpty(arFields[nCol])) {
                                oMappingRow.Visible[i] = true;
                            }
                        }
                        m_lMappings.Add(oMappingRow);
                        Array.Clear(arFields, 0, arFields.Length);
                    }
                }
                oParser.Close();
            }
        }
        /// <summary>
        /// Each header from column 6 on is read as a name followed by a bracketed numeric ID, using
        /// the last '[' and the last ']'. For example, "Slider [Vinyl] [42]" gives the name "Slider
        /// [Vinyl]" and the ID 42. A header without brackets makes Substring throw.
        /// </summary>
        private void SetColumnNames(string[] columnNames) {
            string sName;
            string sColName;
            string sNameID;
            for (int i = 6; i < columnNames.Length; ++i) {
                sName = columnNames[i];
                sColName = sName.Substring(0, sName.LastIndexOf('[')).Trim();
                sNameID = sName.Substring(sName.LastIndexOf('[') + 1, sName.LastIndexOf(']') - sName.LastIndexOf('[') - 1);
                NameID oWindowSet = new NameID();
                oWindowSet.Name = sColName;
                oWindowSet.ID = Convert.ToInt32(sNameID);
                m_lWindowSetData.Add(oWindowSet);
            }
        }
        /// <summary>
        /// Loads the test's unit configuration and processes each windowset element that has a wsid
        /// child. A wsid that is not among the harness's window sets throws, and ProcessData
        /// records the exception as the row's error.
        /// </summary>
        private void BuildCoverageMap(DataRowInfo rowInfo) {
            var oPKTest = m_oAppObject.PKTestDataAccess.GetPKTest(rowInfo.PKTestID);
            var oDoc = new XmlDocument();
            oDoc.LoadXml(oPKTest.UnitConfiguration);
            if (oDoc.DocumentElement == null)
                return;
            int iWindowSetID, nWindowSetIndex;
            List<int> aSingleCountList = new List<int>();
            foreach (XmlNode oWindowSetNode in oDoc.DocumentElement.SelectNodes("windowsets/windowset")) {
                XmlNode oTmpNode = oWindowSetNode.SelectSingleNode("wsid");
                if (oTmpNode == null)
                    continue;

                iWindowSetID = Convert.ToInt32(oTmpNode.Attributes["Value"].Value);
                nWindowSetIndex = m_lWindowSetData.FindIndex(oWS => oWS.ID == iWindowSetID);
                if (nWindowSetIndex == -1)
                {
                    throw new ApplicationException(PKTestingResources.Strings.PKTestCaseUsingDeletedWindowset + " (" + iWindowSetID.ToString() + ").");
                }
                bool bUsed = false;
                // Window-level questions and grilles are counted for both the top-level windows
                // and the subunit windows of this window set.
                bUsed |= BuildCoverageMapForWindows(rowInfo, nWindowSetIndex, oWindowSetNode.SelectNodes("windows/window"));
                bUsed |= BuildCoverageMapForWindows(rowInfo, nWindowSetIndex, oWindowSetNode.SelectNodes("subunits/window"));

                // A window grouping applies to this window set when it lists no windowsets at all,
                // or when one of its windowset entries has this wsid value.
                foreach (XmlNode oWindowGroup in oDoc.DocumentElement.SelectNodes("windowgroupings/windowgrouping")) {
                    if (oWindowGroup.SelectSingleNode("windowsets") == null || oWindowGroup.SelectSingleNode("windowsets/windowset/wsid[@Value='" + iWindowSetID.ToString() + "']") != null) {
                        bUsed |= BuildCoverageMap(rowInfo, nWindowSetIndex, oWindowGroup.SelectNodes("questiongroups/questiongroup"));
                    }
                }
                // Counts a test at most once per window set, even when several windowset elements
                // share a wsid. For example, two elements with wsid 42 that both use answers add 1
                // to that window set's count, not 2.
                if (bUsed && !aSingleCountList.Contains(iWindowSetID)) {
                    m_arTestCaseCount[nWindowSetIndex]++;
                    aSingleCountList.Add(iWindowSetID);
                }
            }
        }
        /// <summary>
        /// Recurses through nested subunits/window elements, counting each window's question groups
        /// and its grille type and pattern against the same window-set index.
        /// </summary>
        private bool BuildCoverageMapForWindows(DataRowInfo rowInfo, int windowSetIndex, XmlNodeList windowNodes) {
            if (windowNodes == null)
                return false;
            bool bUsed = false;
            foreach (XmlNode oWindowNode in windowNodes) {
                bUsed |= BuildCoverageMap(rowInfo, windowSetIndex, oWindowNode.SelectNodes("questiongroups/questiongroup"));

                bUsed |= BuildCoverageMapForGrilles(rowInfo, windowSetIndex, oWindowNode.SelectSingleNode("grilleapp"), "Grille Type");
                bUsed |= BuildCoverageMapForGrilles(rowInfo, windowSetIndex, oWindowNode.SelectSingleNode("grillepattern"), "Grille Pattern");

                bUsed |= BuildCoverageMapForWindows(rowInfo, windowSetIndex, oWindowNode.SelectNodes("subunits/window"));
            }
            return bUsed;
        }
        /// <summary>
        /// Returns true when at least one answer count was incremented.
        /// </summary>
        private bool BuildCoverageMap(DataRowInfo rowInfo, int windowSetIndex, XmlNodeList questionGroups) {
            if (questionGroups == null)
                return false;
            XmlNode oNode;
            Guid oID;
            string sName;
            ConversionMappingRowList aGroup;
            ConversionMappingRowList aQuestion;
            ConversionMappingRow oAnswer;
            bool bUsed = false;
            foreach (XmlNode oQuestionGroup in questionGroups) {
                aGroup = null;
                aQuestion = null;
                oAnswer = null;

                // A group is matched by its id element, falling back to its name; groups with
                // neither, or with no mapping rows, are skipped.
                oNode = oQuestionGroup.SelectSingleNode("id");
                if (oNode != null) {
                    oID = new Guid(oNode.Attributes["Value"].Value);
                    aGroup = m_lMappings.GetGroupList(oID);
                } else {
                    oNode = oQuestionGroup.SelectSingleNode("name");
                    if (oNode != null) {
                        sName = Convert.ToString(oNode.Attributes["Value"].Value);
                        aGroup = m_lMappings.GetGroupList(sName);
                    }
                }
                if (aGroup == null || aGroup.Count == 0)
                    continue;

                foreach (XmlNode oQuestion in oQuestionGroup.SelectNodes("questions/question")) {
                    aQuestion = null;
                    oAnswer = null;
                    // The question is looked up by id, falling back to backendname, across the
                    // whole mapping list rather than within aGroup, so the group match only
                    // decides whether the group's questions are examined at all.
                    oNode = oQuestion.SelectSingleNode("id");
                    if (oNode != null) {
                        oID = new Guid(oNode.Attributes["Value"].Value);
                        aQuestion = m_lMappings.GetQuestionList(oID);
                    } else {
                        oNode = oQuestion.SelectSingleNode("backendname");
                        if (oNode != null) {
                            sName = Convert.ToString(oNode.Attributes["Value"].Value);
                            aQuestion = m_lMappings.GetQuestionList(sName);
                        }
                    }
                    if (aQuestion == null || aQuestion.Count == 0)
                        continue;

                    oNode = oQuestion.SelectSingleNode("visible");
                    // Only an explicit visible value of false skips the question; a missing
                    // visible element counts it. Text that is not a boolean throws a
                    // FormatException, which ProcessData records.
                    if (oNode != null && !Convert.ToBoolean(oNode.Attributes["Value"].Value))
                        continue;

                    // The answer is matched by currentanswerid, falling back to edivalue by name,
                    // and only among the rows of the matched question.
                    oNode = oQuestion.SelectSingleNode("currentanswerid");
                    if (oNode != null) {
                        oID = new Guid(oNode.Attributes["Value"].Value);
                        oAnswer = aQuestion.GetAnswer(oID);
                    } else {
                        oNode = oQuestion.SelectSingleNode("edivalue");
                        if (oNode != null) {
                            sName = Convert.ToString(oNode.Attributes["Value"].Value);
                            oAnswer = aQuestion.GetAnswer(sName);
                        }
                    }
                    if (oAnswer == null)
                        continue;
                    // Each occurrence adds one, so the same answer chosen on two windows of the
                    // same window set gives a count of 2 in that column.
                    oAnswer.AnswerUsageCount[windowSetIndex]++;
                    bUsed = true;
                }
            }
            return bUsed;
        }
        /// <summary>
        /// Grilles are counted as answers of the fixed questions "Grille Type" and "Grille
        /// Pattern", which are matched by the display name, or failing that the backend name, of
        /// the grille node.
        /// </summary>
        private bool BuildCoverageMapForGrilles(DataRowInfo rowInfo, int windowSetIndex, XmlNode grilleNode, string grilleQuestionName) {
            if (grilleNode == null)
                return false;
            bool bUsed = false;
            XmlNode oNode;
            string sName;
            ConversionMappingRowList aGroup;
            ConversionMappingRowList aQuestion;
            ConversionMappingRow oAnswer;
            oNode = grilleNode.SelectSingleNode("displayname");
            if (oNode == null) {
                oNode = grilleNode.SelectSingleNode("backendname");
            }
            if (oNode == null)
                return false;
            sName = Convert.ToString(oNode.Attributes["Value"].Value);
            // Grille counting proceeds only if at least one mapping row has an empty group ID; the
            // question lookup that follows still searches all rows by name.
            aGroup = m_lMappings.GetGroupList(Guid.Empty);
            if (aGroup == null || aGroup.Count == 0)
                return false;
            aQuestion = m_lMappings.GetQuestionList(grilleQuestionName);
            if (aQuestion == null || aQuestion.Count == 0)
                return false;
            oAnswer = aQuestion.GetAnswer(sName);
            if (oAnswer != null) {
                oAnswer.AnswerUsageCount[windowSetIndex]++;
                bUsed = true;
            }
            return bUsed;
        }
        /// <summary>
        /// Overwrites the output file. The header line has three fixed labels and then one quoted
        /// "Name [ID]" per window set, with embedded quotes doubled for CSV.
        /// </summary>
        private void WriteCoverageMap() {
            using (StreamWriter oWriter = new StreamWriter(m_sCoverageMapFile, false)) {
                oWriter.Write("Group Backend Name");
                oWriter.Write(",Question Backend Name");
                oWriter.Write(",Answer Backend Name");
                foreach (NameID oWindowSet in m_lWindowSetData) {
                    oWriter.Write(",\"");
                    oWriter.Write(oWindowSet.Name.Replace("\"", "\"\""));
                    oWriter.Write(" [");
                    oWriter.Write(oWindowSet.ID);
                    oWriter.Write("]\"");
                }
                oWriter.WriteLine();

                // The second line leaves the first two columns empty, puts its label in the third
                // and then gives the number of tests that used each window set.
                oWriter.Write(",,    Test case count:");
                for (int i = 0; i < m_arTestCaseCount.Length; ++i) {
                    oWriter.Write(",\"" + m_arTestCaseCount[i].ToString() + "\"");
                }
                oWriter.WriteLine();

                foreach (ConversionMappingRow oMapping in m_lMappings) {
                    oWriter.Write("\"");
                    oWriter.Write(oMapping.QuestionGroup.Replace("\"", "\"\""));
                    oWriter.Write("\",\"");
                    oWriter.Write(oMapping.Question.Replace("\"", "\"\""));
                    oWriter.Write("\",\"");
                    oWriter.Write(oMapping.Answer.Replace("\"", "\"\""));
                    oWriter.Write("\"");
                    // A cell gets a number only when the answer is visible in that window set or
                    // was used there. For example, Visible false with count 0 leaves the cell
                    // empty, while Visible true with count 0 writes 0.
                    for (int i = 0; i < oMapping.AnswerUsageCount.Length; ++i) {
                        oWriter.Write(',');
                        if (oMapping.Visible[i] || oMapping.AnswerUsageCount[i] > 0) {
                            oWriter.Write(oMapping.AnswerUsageCount[i]);
                        }
                    }
                    oWriter.WriteLine();
                }
            }
        }
        #endregion

        /// <summary>
        /// Starts the processing as soon as the form loads, which is why Initialize must be called
        /// before the form is shown.
        /// </summary>
        private void FormCoverageMapProcess_Load(object sender, EventArgs e) {
            this.backgroundWorker1.RunWorkerAsync();
        }
        private void backgroundWorker1_DoWork(object sender, DoWorkEventArgs e) {
            BackgroundWorker oWorker = (BackgroundWorker)sender;
            ProcessLineItems(oWorker, e);
        }
        private void backgroundWorker1_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            // In virtual mode, a repaint makes the grid request its cell values again, showing the
            // status changes made on the worker thread.
            this.dgvCoverageMap.Refresh();
        }
        /// <summary>
        /// On an error, the message and stack trace are shown and OK stays disabled; on a cancelled
        /// run, OK also stays disabled.
        /// </summary>
        private void backgroundWorker1_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e) {
            if (e.Error != null) {
                MessageBox.Show(PKTestingResources.Strings.CoverageMapError + " " + Environment.NewLine + e.Error.Message + Environment.NewLine + e.Error.StackTrace, PKTestingResources.Strings.CoverageMap);
            } else if (!e.Cancelled) {
                this.btnOK.Enabled = true;
                Refresh();
            }
        }
        /// <summary>
        /// Cancellation is only a request that the worker checks between rows; a harness that is
        /// still running is killed so the worker's wait can end.
        /// </summary>
        private void FormCoverageMapProcess_FormClosing(object sender, FormClosingEventArgs e) {
            if (this.backgroundWorker1.IsBusy) {
                this.backgroundWorker1.CancelAsync();
            }
            if (m_TestHarnessProcess != null && !m_TestHarnessProcess.HasExited) {
                m_TestHarnessProcess.Kill();
                m_TestHarnessProcess.Dispose();
            }
        }
        /// <summary>
        /// Supplies the grid's values from m_alDataRowInfo, turning each status into its localized
        /// text.
        /// </summary>
        private void dgvCoverageMap_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e) {
            DataRowInfo oInfo = m_alDataRowInfo[e.RowIndex];
            if (e.ColumnIndex == colID.Index) {
                e.Value = oInfo.PKTestID;
            } else if (e.ColumnIndex == colStatus.Index) {
                switch (oInfo.Status) {
                    case DataRowStatus.Waiting:
                        e.Value = PKTestingResources.Strings.Waiting;
                        break;
                    case DataRowStatus.Processing:
                        e.Value = PKTestingResources.Strings.Processing;
                        break;
                    case DataRowStatus.Successful:
                        e.Value = PKTestingResources.Strings.Successful;
                        break;
                    case DataRowStatus.HardException:
                        e.Value = PKTestingResources.Strings.Error;
                        break;
                    case DataRowStatus.Skipped:
                        e.Value = PKTestingResources.Strings.Skipped;
                        break;
                    case DataRowStatus.RunningTestHarness:
                        e.Value = PKTestingResources.Strings.ObtainingPKData;
                        break;
                }
            } else if (e.ColumnIndex == colName.Index) {
                e.Value = oInfo.Name;
            } else if (e.ColumnIndex == colGroup.Index) {
                e.Value = oInfo.Group;
            }
        }

        /// <summary>
        /// Only errors (red) and skipped rows (yellow) change colour; other statuses leave the
        /// row's colour as it was.
        /// </summary>
        private void dgvCoverageMap_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e) {
            if (e.RowIndex < 0 || e.RowIndex >= m_alDataRowInfo.Count)
                return;
            DataRowInfo oInfo = m_alDataRowInfo[e.RowIndex];
            if (oInfo.Status == DataRowStatus.HardException) {
                this.dgvCoverageMap.Rows[e.RowIndex].DefaultCellStyle.BackColor = Color.Red;
            } else if (oInfo.Status == DataRowStatus.Skipped) {
                this.dgvCoverageMap.Rows[e.RowIndex].DefaultCellStyle.BackColor = Color.Yellow;
            }
        }

        /// <summary>
        /// Double-clicking a row that has an error shows the full text, which for a failed test is
        /// the whole exception including its stack trace.
        /// </summary>
        private void dgvCoverageMap_CellDoubleClick(object sender, DataGridViewCellEventArgs e) {
            if (this.dgvCoverageMap.SelectedRows != null && this.dgvCoverageMap.SelectedRows.Count == 1) {
                int nRowIndex = this.dgvCoverageMap.SelectedRows[0].Index;
                if (m_alDataRowInfo[nRowIndex] != null && !string.IsNullOrEmpty(m_alDataRowInfo[nRowIndex].ErrorMessage)) {
                    ZALDETIABox.Show(m_alDataRowInfo[nRowIndex].ErrorMessage, this.Text, MessageBoxButtons.OK, SystemIcons.Error, true, this);
                }
            }
        }
        /// <summary>
        /// While the harness runs, activating this dialog brings the harness window to the front.
        /// </summary>
        private void FormCoverageMapProcess_Activated(object sender, EventArgs e) {
            if (m_TestHarnessProcess != null && !m_TestHarnessProcess.HasExited) {
                UIHelper.BringProcessToFront(m_TestHarnessProcess.Id);
            }
        }

        /// <summary>
        /// Disposes the designer components along with the form.
        /// </summary>
        protected override void Dispose(bool disposing) {
            if (disposing) {
                if (this.components != null) {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// The grid is read-only in virtual mode with single full-row selection, and the worker is
        /// set to report progress and support cancellation, both of which ProcessLineItems relies
        /// on.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.PKTesting.FormCoverageMapProcess));
            this.pnlItems = new System.Windows.Forms.Panel();
            this.dgvCoverageMap = new System.Windows.Forms.DataGridView();
            this.colID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colGroup = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ilTabErrorImage = new System.Windows.Forms.ImageList(this.components);
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.pnlItems.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCoverageMap)).BeginInit();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlItems
            // 
            this.pnlItems.Controls.Add(this.dgvCoverageMap);
            resources.ApplyResources(this.pnlItems, "pnlItems");
            this.pnlItems.Name = "pnlItems";
            // 
            // dgvCoverageMap
            // 
            this.dgvCoverageMap.AllowUserToAddRows = false;
            this.dgvCoverageMap.AllowUserToDeleteRows = false;
            this.dgvCoverageMap.AllowUserToResizeRows = false;
            this.dgvCoverageMap.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvCoverageMap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvCoverageMap.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colID,
            this.colGroup,
            this.colName,
            this.colStatus});
            resources.ApplyResources(this.dgvCoverageMap, "dgvCoverageMap");
            this.dgvCoverageMap.MultiSelect = false;
            this.dgvCoverageMap.Name = "dgvCoverageMap";
            this.dgvCoverageMap.ReadOnly = true;
            this.dgvCoverageMap.RowHeadersVisible = false;
            this.dgvCoverageMap.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvCoverageMap.VirtualMode = true;
            this.dgvCoverageMap.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvCoverageMap_CellDoubleClick);
            this.dgvCoverageMap.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvCoverageMap_CellFormatting);
            this.dgvCoverageMap.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.dgvCoverageMap_CellValueNeeded);
            // 
            // colID
            // 
            resources.ApplyResources(this.colID, "colID");
            this.colID.Name = "colID";
            this.colID.ReadOnly = true;
            // 
            // colGroup
            // 
            this.colGroup.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells;
            resources.ApplyResources(this.colGroup, "colGroup");
            this.colGroup.Name = "colGroup";
            this.colGroup.ReadOnly = true;
            // 
            // colName
            // 
            this.colName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.colName, "colName");
            this.colName.Name = "colName";
            this.colName.ReadOnly = true;
            // 
            // colStatus
            // 
            resources.ApplyResources(this.colStatus, "colStatus");
            this.colStatus.Name = "colStatus";
            this.colStatus.ReadOnly = true;
            // 
            // ilTabErrorImage
            // 
            this.ilTabErrorImage.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilTabErrorImage.ImageStream")));
            this.ilTabErrorImage.TransparentColor = System.Drawing.Color.Transparent;
            this.ilTabErrorImage.Images.SetKeyName(0, "Error.ico");
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.butCancel);
            this.pnlBottom.Controls.Add(this.btnOK);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Name = "btnOK";
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "");
            this.imageList1.Images.SetKeyName(1, "");
            this.imageList1.Images.SetKeyName(2, "");
            this.imageList1.Images.SetKeyName(3, "");
            // 
            // backgroundWorker1
            // 
            this.backgroundWorker1.WorkerReportsProgress = true;
            this.backgroundWorker1.WorkerSupportsCancellation = true;
            this.backgroundWorker1.DoWork += new System.ComponentModel.DoWorkEventHandler(this.backgroundWorker1_DoWork);
            this.backgroundWorker1.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.backgroundWorker1_ProgressChanged);
            this.backgroundWorker1.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.backgroundWorker1_RunWorkerCompleted);
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // FormCoverageMapProcess
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butCancel;
            this.Controls.Add(this.pnlItems);
            this.Controls.Add(this.pnlBottom);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormCoverageMapProcess";
            this.Activated += new System.EventHandler(this.FormCoverageMapProcess_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormCoverageMapProcess_FormClosing);
            this.Load += new System.EventHandler(this.FormCoverageMapProcess_Load);
            this.pnlItems.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCoverageMap)).EndInit();
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
