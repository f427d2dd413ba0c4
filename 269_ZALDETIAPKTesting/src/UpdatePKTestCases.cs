/*
 * Re-runs PK conversion on saved test cases and stores the results, starting from ID lists or the
 * checked items of a ListView. From test groups, tests are collected per configurator type and
 * each type runs separately, with m_oType set first because FormUpdatePK and GetConfiguratorInfo
 * read it. A run confirms EDI-imported and baselined cases and may let FormUpdatePK choose parts
 * and version. PKConversionQuote then runs on a thread-pool thread while its dialog is shown
 * modally. Results are saved only if the dialog returns OK and m_bAborted stays false.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Errorhandler;

namespace ZALDETIA.PKTesting
{
    public class UpdatePKTestCases
    {
        private Icon m_oIcon;
        private clsApplicationObject oAppObject;
        /// <summary>
        /// Constructors without eType leave it at its default value until RunUpdateOnGroups assigns
        /// it per type.
        /// </summary>
        private ConfiguratorTypes m_oType;
        private bool m_FromTestGroup;
        /// <summary>
        /// Target PK version: given by the third constructor, or overwritten from FormUpdatePK when
        /// that step is not skipped.
        /// </summary>
        private int m_iPKVersion;
        private bool m_bSkipPKVersion;
        private bool m_bSkipBaselineCheck;
        /// <summary>
        /// Written by the worker thread when conversion fails and read on the UI thread once the
        /// progress dialog closes.
        /// </summary>
        private bool m_bAborted;

        public UpdatePKTestCases(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool FromTestGroup)
        {
            m_oIcon = icon;
            oAppObject = AppObject;
            m_FromTestGroup = FromTestGroup;
            m_bSkipPKVersion = false;
            m_bSkipBaselineCheck = false;
        }

        public UpdatePKTestCases(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, ConfiguratorTypes eType, bool FromTestGroup)
        {
            m_oIcon = icon;
            oAppObject = AppObject;
            m_oType = eType;
            m_FromTestGroup = FromTestGroup;
            m_bSkipPKVersion = false;
            m_bSkipBaselineCheck = false;

        }

        /// <summary>
        /// With SkipPKVersion true, FormUpdatePK is not shown, so PKVersion is used as given and
        /// the pricing, drawing, BOM and nomenclature flags all stay true.
        /// </summary>
        public UpdatePKTestCases(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, bool FromTestGroup, bool SkipPKVersion, 
            int PKVersion, bool SkipCheckingBaseline)
        {
            m_oIcon = icon;
            oAppObject = AppObject;
            m_FromTestGroup = FromTestGroup;
            m_bSkipPKVersion = SkipPKVersion;
            m_iPKVersion = PKVersion;
            m_bSkipBaselineCheck = SkipCheckingBaseline;
        }
        /// <summary>
        /// IDs are group IDs when m_FromTestGroup is set and test IDs otherwise; unknown group IDs
        /// are skipped. For example, IDs 4 and 9 naming two groups of the same type give one list
        /// holding both groups' tests.
        /// </summary>
        public bool UpdateTestCases(List<int> IDList)
        {
            bool bValue = true;

            if (m_FromTestGroup)
            {
                Dictionary<ConfiguratorTypes, PKTestList> GroupLists = new Dictionary<ConfiguratorTypes, PKTestList>();
                PKTestList lsSelected = new PKTestList();
                foreach (int iID in IDList)
                {
                    PKTestGroup oGroup = oAppObject.PKTestDataAccess.GetPKTestGroup(iID);
                    if (oGroup != null)
                    {
                        ConfiguratorTypes eType = oGroup.ConfiguratorType;
                        if (GroupLists.ContainsKey(eType))
                        {
                            lsSelected = GroupLists[eType];
                        }
                        else
                        {
                            lsSelected = new PKTestList();
                            GroupLists.Add(eType, lsSelected);
                        }
                        lsSelected.AddRange(oAppObject.PKTestDataAccess.GetAllPKTests(iID));
                    }
                }
                bValue = RunUpdateOnGroups(GroupLists);
            }
            else
            {
                PKTestList lsSelected = new PKTestList();
                foreach (int iID in IDList)
                {
                    lsSelected.Add(oAppObject.PKTestDataAccess.GetPKTest(iID));
                }
                bValue = RunUpdateOnTests(lsSelected);
            }
            return bValue;
        }

        /// <summary>
        /// Same as the ID overload, but takes IDs from the Tag of each checked item, which must be
        /// a PKTestGroup or a PKTest to match m_FromTestGroup.
        /// </summary>
        public bool UpdateTestCases(ListView View)
        {
            bool bValue = true;

            if (m_FromTestGroup)
            {
               Dictionary<ConfiguratorTypes, PKTestList> GroupLists = GetTestsFromGroup(View);
               bValue = RunUpdateOnGroups(GroupLists);
            }
            else
            {
                PKTestList lsSelected = GetTests(View);
                bValue = RunUpdateOnTests(lsSelected);
            }
            return bValue;
        }

        private bool RunUpdateOnGroups(Dictionary<ConfiguratorTypes, PKTestList> GroupLists)
        {
            bool bValue = true;
            // One prompt covers all types; answering No skips every run.
            if (GroupLists.Count > 1)
            {
                if (MessageBox.Show("There are multiple configurator types. This will update test cases by configurator type and " + 
                    "will show the test cases for each type separately. Do you want to continue?", "Continue?", MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    bValue = false;
                }
            }
            if (bValue)
            {
                // Every type runs even after an earlier one fails, and the result is false if any
                // run returns false. For example, groups of types A, A and B give two runs.
                foreach (KeyValuePair<ConfiguratorTypes, PKTestList> kvp in GroupLists)
                {
                    PKTestList lsSelected = kvp.Value;
                    m_oType = kvp.Key;
                    if (!RunUpdateOnTests(lsSelected))
                    {
                        bValue = false;
                    }
                }
            }
            return bValue;
        }
        
        private bool RunUpdateOnTests(PKTestList lsSelected)
        {
            bool bValue = true;
            bool bPricing = true;
            bool bDrawing = true;
            bool bBOM = true;
            bool bNomenclature = true;

            // Answering No leaves bValue false, so nothing below runs and the method returns
            // false.
            if (lsSelected.ContainsEDIImportedPKTests())
            {
                if (MessageBox.Show("Some of the selected cases were EDI imported. Updating will cause the imported values to be lost. Do you want to continue?", 
                    "Continue?", MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    bValue = false;
                }
            }
            if (bValue)
            {
                if (!m_bSkipBaselineCheck)
                {
                    // Counts tests with a baseline session; a No answer returns at once without
                    // showing the version dialog.
                    int iCount = lsSelected.Count(g => g.BaselineSessionID.HasValue);
                    if (iCount > 0)
                    {
                        if (DialogResult.No == MessageBox.Show("You are updating at least one Test Case that has a baseline assigned. This could invalidate your baseline " +
                            "information. " + "Are you sure you want to continue?", 
                            "Editing a Baseline Test Case", MessageBoxButtons.YesNo))
                            {
                                return false;
                            }
                    }
                }
                if (!m_bSkipPKVersion)
                {
                    // Options are read even after Cancel, but bValue is then false, so they go
                    // unused.
                    FormUpdatePK form = new FormUpdatePK(m_oIcon, oAppObject, m_oType, lsSelected);
                    if (form.ShowDialog() != DialogResult.OK)
                    {
                        bValue = false;
                    }
                    //Get variable values
                    bPricing = form.Pricing;
                    bDrawing = form.Drawing;
                    bBOM = form.Bom;
                    bNomenclature = form.Nomenclature;
                    m_iPKVersion = form.PKVersion;
                }
                if (bValue)
                {
                    //Do the updating of the test cases
                    ConfiguratorStruct COSS = GetConfiguratorInfo(m_iPKVersion);
                    // The flags come straight from FormUpdatePK, or are all true when it was
                    // skipped; COSS is the configurator info for m_iPKVersion and m_oType.
                    PKConversionQuote process = new PKConversionQuote(oAppObject, oAppObject.DataAccess, lsSelected,
                        bPricing, bDrawing, bBOM, bNomenclature, COSS);
                    // Reset before each run because the field persists across the per-type runs
                    // made by RunUpdateOnGroups.
                    m_bAborted = false;
                    // Queued before ShowDialog, so the dialog's message loop keeps running during
                    // the conversion; the worker marshals back to the dialog through Invoke.
                    ThreadPool.QueueUserWorkItem(WorkThreadPKConversionQuote, process);
                    if (process.ShowDialog() == DialogResult.OK)
                    {
                        if (!m_bAborted)
                        {
                            // Each converted test is written back through AddPKTest only after
                            // both checks pass.
                            foreach (PKTest oTest in process.UpdatedPKTests)
                            {
                                oAppObject.PKTestDataAccess.AddPKTest(oTest);
                            }
                            bValue = true;
                        }
                        else
                        {
                            bValue = false;
                        }
                    }
                    else
                    {
                        bValue = false;
                    }
                    // Disposed whatever the outcome, after the updated tests have been read.
                    process.Dispose();
                }
            }
            return bValue;
        }

        private Dictionary<ConfiguratorTypes, PKTestList> GetTestsFromGroup(ListView View)
        {
            Dictionary<ConfiguratorTypes, PKTestList> GroupLists = new Dictionary<ConfiguratorTypes, PKTestList>();
            PKTestList lsSelected = new PKTestList();
            // Group tests are reloaded from data access by group ID rather than taken from the
            // item objects.
            foreach (ListViewItem oItem in View.CheckedItems)
            {
                PKTestGroup oGroup = (PKTestGroup)oItem.Tag;
                int iID = oGroup.PKTestGroupID;
                ConfiguratorTypes eType = oGroup.ConfiguratorType;
                if (GroupLists.ContainsKey(eType))
                {
                    lsSelected = GroupLists[eType];
                }
                else
                {
                    lsSelected = new PKTestList();
                    GroupLists.Add(eType, lsSelected);
                }
                lsSelected.AddRange(oAppObject.PKTestDataAccess.GetAllPKTests(iID));
            }
            return GroupLists;
        }

        private PKTestList GetTests(ListView View)
        {
            PKTestList lsSelected = new PKTestList();
            foreach (ListViewItem oItem in View.CheckedItems)
            {
                // Each test is fetched again by ID, so the conversion uses the stored record
                // rather than the Tag object.
                int iID = ((PKTest)oItem.Tag).PKTestID;
                lsSelected.Add(oAppObject.PKTestDataAccess.GetPKTest(iID));
            }
            return lsSelected;
        }

        /// <summary>
        /// Runs on a thread-pool thread. Any exception is shown in the error dialog and marks the
        /// run aborted, so RunUpdateOnTests saves nothing even if the dialog then closes with OK.
        /// </summary>
        private void WorkThreadPKConversionQuote(object o)
        {
            PKConversionQuote process = o as PKConversionQuote;
            try
            {
                process.Initialize();
                process.RunConversion(true);
                return;
            }
            catch (ThreadAbortException)
            {
                m_bAborted = true;
                return;
            }
            catch (Exception exc)
            {
                ZALDETIA.Errorhandler.ErrorHandler eh = new ZALDETIA.Errorhandler.ErrorHandler(exc);
                eh.ShowDialog();
                m_bAborted = true;
                return;
            }
            finally
            {
                // Runs on every exit path. It enables the cancel button and, when
                // ContinueWithOutUserClick is set, calls Finish; both happen on the dialog's
                // thread via Invoke because this code runs on a pool thread.
                if (process != null)
                {
                    MethodInvoker finish = delegate
                    {
                        process.CancelBtn.Enabled = true;
                        if (process.ContinueWithOutUserClick)
                        {
                            process.Finish();
                        }
                    };
                    if (process.InvokeRequired)
                    {
                        process.Invoke(finish);
                    }
                    else
                    {
                        finish();
                    }
                }
            }
        }

        /// <summary>
        /// Two lookups: the PK version number and m_oType give a version Guid, which then loads the
        /// configurator info.
        /// </summary>
        private ConfiguratorStruct GetConfiguratorInfo(int VersionID)
        {
            Guid COSversion = oAppObject.LocalDataAccess.GetVersionID(VersionID, m_oType);

            return oAppObject.LocalDataAccess.GetVersionInfo(COSversion);
        }
    }
}
