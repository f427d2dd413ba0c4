// FormUpdatePK and PKConversionQuote, used by UpdatePKTestCases and FormImportQuote: choose what to refresh and the PK
// version, then convert the saved test cases to that version the way PKTestThread.RunConfigurator converts a test
// case's unit (CallConfigurator.UpdatePKToLatest), on a worker thread.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PKTesting
{
    /// <summary>Asks which parts of the chosen test cases to refresh and which local PK version to convert them to.</summary>
    public class FormUpdatePK : Form
    {
        private readonly CheckBox chkPricing, chkDrawing, chkBom, chkNomenclature;
        private readonly ComboBox cboVersion;

        /// <summary>
        /// The tests list only feeds the caption count, and a null list shows 0. The versions
        /// offered come from the configurator ID that the local database maps the given type to.
        /// </summary>
        public FormUpdatePK(Icon icon, clsApplicationObject appObject, ConfiguratorTypes type, PKTestList tests)
        {
            Label lblVersion = new Label { Text = "PK Version", Location = new System.Drawing.Point(10, 13), Width = 80 };
            cboVersion = new ComboBox { Location = new System.Drawing.Point(95, 10), Width = 120, DropDownStyle = ComboBoxStyle.DropDownList };
            // Pricing, Drawing and BOM start checked and Nomenclature does not, so accepting the
            // defaults refreshes everything except nomenclature. The caller reads the choices back
            // through the four bool properties after the dialog closes.
            chkPricing = new CheckBox { Text = "Pricing", Checked = true, Location = new System.Drawing.Point(10, 40), Width = 200 };
            chkDrawing = new CheckBox { Text = "Drawing", Checked = true, Location = new System.Drawing.Point(10, 63), Width = 200 };
            chkBom = new CheckBox { Text = "BOM", Checked = true, Location = new System.Drawing.Point(10, 86), Width = 200 };
            chkNomenclature = new CheckBox { Text = "Nomenclature", Location = new System.Drawing.Point(10, 109), Width = 200 };
            Button btnOK = new Button { Text = "OK", Location = new System.Drawing.Point(110, 140) };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(195, 140) };
            // OK closes the dialog only when a version is selected. When the local database holds
            // no complete version the list is empty, a click does nothing, and the dialog can only
            // be cancelled.
            btnOK.Click += (s, e) =>
            {
                if (cboVersion.SelectedItem != null)
                    DialogResult = DialogResult.OK;
            };
            Controls.AddRange(new Control[] { lblVersion, cboVersion, chkPricing, chkDrawing, chkBom, chkNomenclature, btnOK, btnCancel });
            ClientSize = new System.Drawing.Size(280, 175);
            // For example, a list of 12 tests gives the caption "Update PK (12 test cases)".
            Text = "Update PK (" + (tests == null ? 0 : tests.Count) + " test cases)";
            if (icon != null)
                Icon = icon;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;

            // The versions of this configurator type the local database holds completely, newest first.
            Guid configuratorID = appObject.LocalDataAccess.GetConfiguratorID(type);
            // Counts down from the highest version number to 1 and keeps only those
            // CheckForPKVersion accepts. A maximum of 5 tries 5, 4, 3, 2, 1 in that order; a
            // maximum of 0 or less adds nothing.
            for (int version = appObject.LocalDataAccess.GetMaxVersionInt(configuratorID); version > 0; version--)
            {
                if (appObject.LocalDataAccess.CheckForPKVersion(configuratorID, version, true, false, null))
                    cboVersion.Items.Add(version);
            }
            // Preselecting index 0 makes the newest complete version the default, so OK works at
            // once whenever any version exists.
            if (cboVersion.Items.Count > 0)
                cboVersion.SelectedIndex = 0;
        }

        public bool Pricing { get { return chkPricing.Checked; } }
        public bool Drawing { get { return chkDrawing.Checked; } }
        public bool Bom { get { return chkBom.Checked; } }
        public bool Nomenclature { get { return chkNomenclature.Checked; } }
        /// <summary>The chosen version; -1 when none was chosen.</summary>
        public int PKVersion { get { return cboVersion.SelectedItem == null ? -1 : (int)cboVersion.SelectedItem; } }
    }

    /// <summary>
    /// Converts test cases to the configurator's PK version (Initialize, then RunConversion on a worker thread while the
    /// dialog shows the log). UpdatedPKTests holds the converted tests; a test whose conversion ends in fatal errors is
    /// left out and logged. OK keeps the converted tests, Cancel none.
    /// </summary>
    public class PKConversionQuote : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly PKTestList m_oTests;
        private readonly bool m_bPricing, m_bDrawing, m_bBOM, m_bNomenclature;
        private readonly ConfiguratorStruct m_oConfigurator;
        private readonly PKTestList m_oUpdatedTests = new PKTestList();
        private readonly StringBuilder m_sbLog = new StringBuilder();
        private readonly TextBox txtLog;
        private readonly Button btnOK;
        /// <summary>
        /// Filled by Initialize and handed to every CallConfigurator that ConvertTest creates, so
        /// Initialize must run before RunConversion.
        /// </summary>
        private Hashtable m_htConfiguratorStructsById;
        /// <summary>
        /// Finish can set this from the worker thread while the Shown handler reads it on the UI
        /// thread, so it is volatile.
        /// </summary>
        private volatile bool m_bFinished;

        public PKConversionQuote(clsApplicationObject appObject, ZALDETIA.IDataAccess.IDataAccess dataAccess, PKTestList tests, bool pricing, bool drawing, bool bom, bool nomenclature, ConfiguratorStruct configurator)
        {
            m_oAppObject = appObject;
            // A null list becomes an empty one, so the log reports 0 test cases and RunConversion
            // finishes at once with nothing converted.
            m_oTests = tests ?? new PKTestList();
            m_bPricing = pricing;
            m_bDrawing = drawing;
            m_bBOM = bom;
            m_bNomenclature = nomenclature;
            m_oConfigurator = configurator;

            txtLog = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Location = new System.Drawing.Point(10, 10), Size = new System.Drawing.Size(460, 240) };
            // OK starts disabled and RunConversion enables it when the loop ends, so OK cannot be
            // pressed before every test has been tried.
            btnOK = new Button { Text = "OK", Enabled = false, Location = new System.Drawing.Point(310, 260) };
            CancelBtn = new Button { Text = "Cancel", Enabled = false, DialogResult = DialogResult.Cancel, Location = new System.Drawing.Point(395, 260) };
            // OK goes through Finish rather than setting DialogResult directly, so a click and a
            // call from the worker take the same path.
            btnOK.Click += (s, e) => Finish();
            Controls.AddRange(new Control[] { txtLog, btnOK, CancelBtn });
            ClientSize = new System.Drawing.Size(480, 295);
            Text = "PK Conversion";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            CancelButton = CancelBtn;
            // Finish and Log skip their BeginInvoke while the handle does not exist yet. This
            // handler catches up once the form shows: it paints the log gathered so far and closes
            // with OK if Finish already ran.
            Shown += (s, e) =>
            {
                ShowLog();
                if (m_bFinished)
                    DialogResult = DialogResult.OK;
            };
        }

        /// <summary>Disabled while the conversion runs; the worker enables it when done.</summary>
        public Button CancelBtn { get; private set; }

        /// <summary>Set by RunConversion when every test converted and it was asked to go on without a click.</summary>
        public bool ContinueWithOutUserClick { get; private set; }

        public PKTestList UpdatedPKTests { get { return m_oUpdatedTests; } }

        public void Initialize()
        {
            m_htConfiguratorStructsById = new Hashtable();
            // Keyed by ConfiguratorID; if two entries share an ID, the later one replaces the
            // earlier.
            foreach (ConfiguratorStruct cs in m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false))
                m_htConfiguratorStructsById[cs.ConfiguratorID] = cs;
            Log("Converting " + m_oTests.Count + " test cases to PK version " + m_oConfigurator.PKVersion + ".");
        }

        /// <summary>Converts every test; continueWithoutUserClick: close by itself (OK) when no test failed.</summary>
        public void RunConversion(bool continueWithoutUserClick)
        {
            // Only failures are counted here; the converted count in the log is the size of
            // m_oUpdatedTests.
            int failed = 0;
            foreach (PKTest test in m_oTests)
            {
                if (!ConvertTest(test))
                    failed++;
            }
            Log(string.Format("Done: {0} converted, {1} failed.", m_oUpdatedTests.Count, failed));
            // For example, 10 tests with 1 failure set this to false even when the caller asked to
            // go on without a click, so the dialog waits for the user.
            ContinueWithOutUserClick = continueWithoutUserClick && failed == 0;
            // This runs on the worker thread, so the button is enabled through BeginInvoke on the
            // UI thread. If the handle does not exist yet, the call is skipped and OK stays
            // disabled.
            if (IsHandleCreated)
                BeginInvoke((MethodInvoker)delegate { btnOK.Enabled = true; });
        }

        /// <summary>
        /// Overwrites the fields of the given test object in place and adds that same object to
        /// m_oUpdatedTests only after the update passes. A failed test is logged and its object is
        /// left as it was.
        /// </summary>
        private bool ConvertTest(PKTest test)
        {
            // The line item master built from the saved test is retargeted to the chosen version:
            // PK version, configurator ID, and the configurator version ID looked up from that PK
            // version.
            clsLineItemMaster lim = CommonFunctions.GetLineItemMasterFromPKTestForConfigurator(test, m_oConfigurator, m_oAppObject);
            lim.ProductKnowledgeVer = m_oConfigurator.PKVersion;
            lim.ConfiguratorID = m_oConfigurator.ConfiguratorID;
            lim.ConfiguratorVersion = m_oAppObject.LocalDataAccess.GetConfiguratorVersionID(lim.ProductKnowledgeVer);

            // The quote comes from the client of the test's group and from the test's business and
            // market segments, and is then cloned for the test case.
            Guid clientID = m_oAppObject.PKTestDataAccess.GetClientIDFromPKGroup(test.PKTestGroupID);
            clsQuotation quote = CommonFunctions.SetupQuoteCloneForTestCase(
                CommonFunctions.GetQuote(m_oAppObject, clientID, test.BusinessSegment, test.MarketSegmentID, false), test, clientID);

            ZALDETIA.CallOldParadigm.CallConfigurator callConfigurator = new ZALDETIA.CallOldParadigm.CallConfigurator(m_oConfigurator, m_oAppObject, null, quote, m_htConfiguratorStructsById);
            // UseLatestPK is off, so the update targets lim.ProductKnowledgeVer, which was set
            // above, rather than the newest version. The brand version filtering rule and the
            // user's brand access checks are switched off for the call.
            callConfigurator.UseLatestPK = false;
            callConfigurator.RespectBrandVersionFilteringRule = false;
            callConfigurator.SkipUserBrandAccessChecks = true;

            var updateArgs = new ZALDETIA.CallOldParadigm.CallConfiguratorUpdatePKToLatestParams
            {
                LineItemMaster = lim,
                ChangesXml = string.Empty,
                KeepPrices = false,
                KeepCustomerPrices = false,
                IgnoreChangedPKData = false,
                IgnoreOtherConfigTypes = false,
                OverriddenMinorLineNumber = -1,
                TransformationPKInfoList = null,
                ConformanceRulesToRun = null,
                ForCopy = false,
                RunNomenclaturePKTest = m_bNomenclature
            };
            // UpdatePKToLatest reports back through updateArgs: LineItemMaster, ChangesXml and
            // SerializedNomenclaturePKTestData are all read from it afterwards.
            bool updateSuccessful = callConfigurator.UpdatePKToLatest(updateArgs);
            lim = updateArgs.LineItemMaster;

            // As in PKTestThread: an unsuccessful update still counts when its changes hold no fatal error.
            if (!updateSuccessful && !string.IsNullOrEmpty(updateArgs.ChangesXml))
            {
                // MessageCount groups the messages in ChangesXml by level. A failed update whose
                // changes hold no FatalError message is accepted; otherwise each fatal message is
                // logged with the test name. A failure with empty ChangesXml is never accepted.
                Dictionary<PKConversionErrorLevels, List<string>> messages = UnitTestProcess.MessageCount(updateArgs.ChangesXml, PKConversionErrorLevels.FatalError);
                if (!messages.ContainsKey(PKConversionErrorLevels.FatalError) || messages[PKConversionErrorLevels.FatalError].Count == 0)
                    updateSuccessful = true;
                else
                    foreach (string message in messages[PKConversionErrorLevels.FatalError])
                        Log(test.Name + ": " + message);
            }
            if (!updateSuccessful)
            {
                Log(test.Name + ": not converted.");
                return false;
            }

            // The PK version and unit configuration are always copied. Drawing, pricing, BOM and
            // nomenclature are copied only when chosen, and unchosen parts keep their saved
            // values.
            test.PKVersion = lim.ProductKnowledgeVer;
            test.UnitConfigurationNative = lim.UnitConfigurationNative;
            if (m_bDrawing)
                test.DrawingNative = lim.SerializedDrawingPrimesNative;
            if (m_bPricing)
                CommonFunctions.UpdatePricing(test, lim);
            if (m_bBOM)
                test.BOM = callConfigurator.GenerateBOM(lim);
            // Nomenclature data is replaced only when it was asked for and the update produced
            // some; otherwise the test keeps its old nomenclature data.
            if (m_bNomenclature && !string.IsNullOrEmpty(updateArgs.SerializedNomenclaturePKTestData))
            {
                NomenclaturePKTestResultData nomenclature = new NomenclaturePKTestResultData();
                nomenclature.LoadSerialization(updateArgs.SerializedNomenclaturePKTestData);
                test.NomenclaturePKTestData = nomenclature;
            }
            // Additions happen on the worker while UpdatedPKTests can be read from the UI side, so
            // the list is locked.
            lock (m_oUpdatedTests)
                m_oUpdatedTests.Add(test);
            Log(test.Name + ": converted.");
            return true;
        }

        /// <summary>Closes the dialog with OK (from any thread; before it shows, it closes as soon as it is shown).</summary>
        public void Finish()
        {
            // The flag is set before the handle check, so a call made before the form is shown
            // still closes it through the Shown handler.
            m_bFinished = true;
            if (IsHandleCreated)
                BeginInvoke((MethodInvoker)delegate { DialogResult = DialogResult.OK; });
        }

        /// <summary>
        /// Callable from any thread. The line is appended under the lock, then the UI thread is
        /// asked to repaint; before the handle exists, the Shown handler paints the whole log.
        /// </summary>
        private void Log(string line)
        {
            lock (m_sbLog)
                m_sbLog.AppendLine(line);
            if (IsHandleCreated)
                BeginInvoke((MethodInvoker)ShowLog);
        }

        /// <summary>
        /// Replaces the text box with the full log each time, so several queued repaints end in the
        /// same text.
        /// </summary>
        private void ShowLog()
        {
            lock (m_sbLog)
                txtLog.Text = m_sbLog.ToString();
        }
    }
}
