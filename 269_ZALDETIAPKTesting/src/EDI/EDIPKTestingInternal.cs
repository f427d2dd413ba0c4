/*
 * Imports PK test cases from EDI files into a test group. The helper's Import seeds an
 * EDIPKTestingImport with the group's existing tests. That object creates the parser class named
 * in the configuration and runs it over the files. The parser's EDIDataList raises MaxListCount at
 * 50 records, and each batch goes through SaveEDIPKTestData to the importer, which builds PKTest
 * objects, screens duplicate unit configurations, stores them and records their IDs. On a result
 * that asks for deletion, those tests are deleted again, and so is the group if it was newly
 * created.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PKTesting.EDI {

    /// <summary>
    /// Succeeded is the only code that lets Parse move on to the next file; the AndDelete codes
    /// make Import delete what the run stored, while plain Canceled and Errored keep it.
    /// </summary>
    public enum EDIPKTestingParserReturnCodes { Canceled, CanceledAndDelete, Errored, ErroredAndDelete, Succeeded };

    public abstract class AEDIPKTestingParser : IDisposable {

        #region Events

        public delegate void OnSaveEDIPKTestData(EDIPKTestDataList Data);

        public event OnSaveEDIPKTestData SaveEDIPKTestData;

        #endregion
        #region Public Properties

        public List<string> Files { get; set; }

        public EDIPKTestDataList EDIDataList { get; private set; }

        #endregion
        #region Private Methods

        /// <summary>
        /// Hands the current batch to the subscriber and then empties the list, so the next records
        /// start a fresh batch; with no subscriber the list is kept and every later add raises the
        /// event again.
        /// </summary>
        protected void EDIDataList_MaxListCount() {
            if (this.SaveEDIPKTestData != null) {
                this.SaveEDIPKTestData(this.EDIDataList);
                this.EDIDataList.Clear();
            }
        }

        #endregion
        #region Constructors

        public AEDIPKTestingParser() : this(new List<string>()) { }

        public AEDIPKTestingParser(List<string> FileList) {
            this.Files = ((FileList != null) ? FileList : new List<string>());
            this.EDIDataList = new EDIPKTestDataList();
            // The 50th record triggers a save, so records are stored in batches during parsing
            // rather than all at the end.
            this.EDIDataList.ListCountMax = 50;
            this.EDIDataList.MaxListCount += new EDIPKTestDataList.OnMaxListCount(EDIDataList_MaxListCount);
        }

        #endregion
        #region IDisposable Members

        public void Dispose() {
            this.EDIDataList.MaxListCount -= new EDIPKTestDataList.OnMaxListCount(EDIDataList_MaxListCount);
        }

        #endregion
        #region Public Methods

        /// <summary>
        /// Stops at the first file that does not succeed and returns its code without flushing;
        /// Import's own final save call then stores those leftover records. When every file
        /// succeeds, the last partial batch is flushed here, and this also happens when Files is
        /// empty.
        /// </summary>
        public virtual EDIPKTestingParserReturnCodes Parse() {
            EDIPKTestingParserReturnCodes ReturnCode = EDIPKTestingParserReturnCodes.Succeeded;

            foreach (string File in this.Files) {
                ReturnCode = ParseFile(File);

                if (ReturnCode != EDIPKTestingParserReturnCodes.Succeeded) {
                    return ReturnCode;
                }
            }

            // for remaining data
            this.EDIDataList_MaxListCount();

            return ReturnCode;
        }

        public virtual EDIPKTestingParserReturnCodes ParseFile(string File) {
            return EDIPKTestingParserReturnCodes.Succeeded;
        }

        #endregion
    }

    internal class EDIPKTestingImport : IDisposable {

        #region Private Class Variables

        private AEDIPKTestingParser m_oParser;

        private List<int> m_lsPKTestsAdded;

        private string m_sError;

        private List<string> m_lsUnitConfigs;

        /// <summary>
        /// Null until the user has been asked about a duplicate, then holds the answer, so the
        /// prompt appears at most once per instance.
        /// </summary>
        private bool? m_bAllowDuplicateCases;

        #endregion
        #region Public Properties

        public clsApplicationObject AppObject { get; private set; }

        public List<string> Files { get; set; }

        public int PKTestGroupID { get; set; }

        public bool NewlyCreatedGroup { get; set; }

        public string Errors {
            get { return m_sError; }
        }

        #endregion

        /// <summary>
        /// Stores each batch the parser delivers, skipping cases that AddCase rejects and recording
        /// the ID read after AddPKTest so that CleanUp can remove it.
        /// </summary>
        public void m_oParser_SaveEDIPKTestData(EDIPKTestDataList Data) {
            IEnumerable<PKTest> lsPKTests = this.BuildPKTestList(Data);

            foreach (PKTest oPKTest in lsPKTests) {

                if (this.AddCase(oPKTest)) {
                    this.AppObject.PKTestDataAccess.AddPKTest(oPKTest);

                    this.m_lsPKTestsAdded.Add(oPKTest.PKTestID);
                }
            }
        }

        #region Constructors

        public EDIPKTestingImport(clsApplicationObject oAppObject, PKTestList ExistingPKTestCases) {
            this.AppObject       = oAppObject;
            this.Files           = new List<string>();
            this.NewlyCreatedGroup = false;
            this.PKTestGroupID   = -1;

            this.m_sError = string.Empty;

            this.m_lsUnitConfigs = new List<string>();

            this.m_bAllowDuplicateCases = null;

            if (ExistingPKTestCases != null) {
                foreach (PKTest oPKTest in ExistingPKTestCases) {
                    if (!this.m_lsUnitConfigs.Contains(oPKTest.UnitConfiguration)) {
                        this.m_lsUnitConfigs.Add(oPKTest.UnitConfiguration);
                    }
                }
            }
        }

        #endregion
        #region IDisposable Members

        public void Dispose() {
            if (this.m_oParser != null) {
                this.m_oParser.Dispose();
                this.m_oParser = null;
            }
        }

        #endregion
        #region Public Methods

        public EDIPKTestingParserReturnCodes Import() {
            // With no files, or with the -1 group ID, this fails at once, before a parser is
            // created or anything is stored.
            if (this.Files.Count.Equals(0) || this.PKTestGroupID.Equals(-1)) {
                return EDIPKTestingParserReturnCodes.Errored;
            }

            EDIPKTestingParserReturnCodes ReturnCode = EDIPKTestingParserReturnCodes.Succeeded;

            this.m_lsPKTestsAdded = new List<int>();

            // Parser creation sits outside the try block, so a failure here reaches the caller as
            // an exception instead of becoming ErroredAndDelete.
            this.m_oParser = EDIPKTestingParserHelper.CreateEDIPKTestingParser(this.AppObject.AppConfig);
            this.m_oParser.SaveEDIPKTestData += this.m_oParser_SaveEDIPKTestData;
            this.m_oParser.Files = this.Files;

            try {
                ReturnCode = this.m_oParser.Parse();

                // for any remaining cases
                this.m_oParser_SaveEDIPKTestData(this.m_oParser.EDIDataList);

                this.m_oParser.SaveEDIPKTestData -= this.m_oParser_SaveEDIPKTestData;
            } catch (Exception oEx) {

                // Any exception from parsing or storing appends a newline and its message to
                // Errors and becomes ErroredAndDelete, so the tests already stored are deleted
                // below.
                this.m_sError = this.m_sError + '\n' + oEx.Message;

                ReturnCode = EDIPKTestingParserReturnCodes.ErroredAndDelete;
            }

            if ((ReturnCode == EDIPKTestingParserReturnCodes.CanceledAndDelete) ||
                (ReturnCode == EDIPKTestingParserReturnCodes.ErroredAndDelete)) {
                this.CleanUp();
            }

            return ReturnCode;
        }

        #endregion
        #region Private Methods

        /// <summary>
        /// Each record becomes a PKTest in the target group, with the unit text compressed by
        /// Zip.ZipData, PKVersion -1 and EDIImported true.
        /// </summary>
        private PKTestList BuildPKTestList(EDIPKTestDataList DataList) {
            PKTestList lsPKTests = new PKTestList();

            PKTest oPKTest = null;

            foreach (EDIPKTestData PKTestData in DataList) {
                oPKTest = new PKTest();

                oPKTest.PKTestGroupID          = this.PKTestGroupID;
                oPKTest.Name                   = PKTestData.Name;
                oPKTest.Price                  = PKTestData.TotalPrice;
                oPKTest.BrandID                = PKTestData.BrandID;
                oPKTest.UnitConfigurationNative = Zip.ZipData(PKTestData.Unit);
                oPKTest.PKVersion              = -1;
                oPKTest.EDIImported            = true;
                oPKTest.Comment                = PKTestData.Comment;

                lsPKTests.Add(oPKTest);
            }

            return lsPKTests;
        }

        /// <summary>
        /// Decides whether a case may be stored. Take existing configurations {A}: a case with A
        /// prompts the user, and answering No stores false, so that case is skipped. A later B is
        /// new, so it is added to the set and allowed. A second B is then found in the set and
        /// skipped without a prompt. Answering Yes stops all checking for the rest of this
        /// instance, and new configurations are no longer recorded.
        /// </summary>
        private bool AddCase(PKTest Case) {

            bool bAllowDuplicateCase = true;
            if (!this.m_bAllowDuplicateCases.HasValue || !this.m_bAllowDuplicateCases.Value) {
                if (this.m_lsUnitConfigs.Contains(Case.UnitConfiguration)) {

                    if (!this.m_bAllowDuplicateCases.HasValue) {
                        this.m_bAllowDuplicateCases = (MessageBox.Show(PKTestingResources.Strings.DuplicateTestCaseImportPrompt,
                            PKTestingResources.Strings.DuplicateTestCaseImportPromptCaption, MessageBoxButtons.YesNo) == DialogResult.Yes);
                    }

                    bAllowDuplicateCase = this.m_bAllowDuplicateCases.Value;
                }
                else {
                    this.m_lsUnitConfigs.Add(Case.UnitConfiguration);
                }
            }

            return bAllowDuplicateCase;
        }

        /// <summary>
        /// Deletes each test recorded during this run, then deletes the group only when the caller
        /// marked it as newly created, so an existing group keeps its earlier tests.
        /// </summary>
        private void CleanUp() {

            foreach (int PKTestID in this.m_lsPKTestsAdded) {
                this.AppObject.PKTestDataAccess.DeletePKTest(PKTestID);
            }

            if (this.NewlyCreatedGroup) {
                this.AppObject.PKTestDataAccess.DeletePKTestGroup(this.PKTestGroupID);
            }
        }

        #endregion

    }

    public static class EDIPKTestingParserHelper {

        #region Public Methods

        /// <summary>
        /// Builds the parser by reflection from the assembly and class names in the configuration,
        /// and the class lookup ignores case. A type that is not found gives null and the
        /// ApplicationException below. A type that does not derive from AEDIPKTestingParser fails
        /// the cast with InvalidCastException.
        /// </summary>
        public static AEDIPKTestingParser CreateEDIPKTestingParser(clsApplicationConfiguration appConfig) {
            AEDIPKTestingParser oEDIPKTestingParser = null;

            string sAssembly = appConfig.EDIPKTestingParserAssembly;

            Assembly oAssembly = null;

            oAssembly = Assembly.Load(sAssembly);

            string sClass = appConfig.EDIPKTestingParserClass;

            if (oAssembly != null)
                oEDIPKTestingParser = (AEDIPKTestingParser)oAssembly.CreateInstance(sClass, true);

            if (oEDIPKTestingParser == null)
                throw new ApplicationException("Could not create EDI PK testing parser object " +
                    sAssembly + "." + sClass);

            return oEDIPKTestingParser;
        }

        /// <summary>
        /// Loads the group's current tests to seed duplicate detection, runs one import and
        /// disposes the importer, then returns the import's code.
        /// </summary>
        public static EDIPKTestingParserReturnCodes Import(List<string> Files, int PKGroup, bool NewlyCreatedPKGroup, clsApplicationObject oAppObject) {
            EDIPKTestingParserReturnCodes ReturnCode = EDIPKTestingParserReturnCodes.Succeeded;

            EDIPKTestingImport oEDIImport =
                new EDIPKTestingImport(oAppObject, oAppObject.PKTestDataAccess.GetAllPKTests(PKGroup)) { Files = Files,
                    NewlyCreatedGroup = NewlyCreatedPKGroup, PKTestGroupID = PKGroup };

            ReturnCode = oEDIImport.Import();

            oEDIImport.Dispose();

            return ReturnCode;
        }

        #endregion

    }
}
