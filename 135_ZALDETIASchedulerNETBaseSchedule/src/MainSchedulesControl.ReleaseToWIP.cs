/*
 * Releases selected schedule items to WIP from this control: it shows a release dialog, reads the
 * user's choices from it, and then either queues the release for background processing or releases
 * directly. A direct release then runs bin logic, prints paperwork, label and cut list reports,
 * and writes machine and CNC files. DoReleaseToWIPNew handles a single schedule.
 * DoReleaseToWIPRelatedSchedules loops over the related master schedules returned by its dialog,
 * using the loop index to read each schedule's own selections. Both methods store the new batch
 * name in m_sBatchName and time their steps with PerformanceData rows that are saved under the
 * batch ID. View filter IDs are created before the reports and machine files that use them, and
 * are purged afterwards. Two helpers pick the view preference from the all, pending, WIP or
 * complete sub-control.
 */
using System;
using System.Data;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.View;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Collections.Generic;
using Microsoft.Win32;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	public partial class MainSchedulesControl : System.Windows.Forms.UserControl
	{
        #region Release to WIP Methods
		/// <summary>
		/// Returns true once the dialog is confirmed with OK and no exception occurs, even if the
		/// user then answers No to the started-items prompt or every item is filtered out. It
		/// returns false on Cancel or on any caught exception. The batch ID lookup and the
		/// performance save run on Cancel as well.
		/// </summary>
		private bool DoReleaseToWIPNew(IView view, ArrayList viewTagItems, AssemblyStatus assemblyStatus, ViewTypes viewType, int scheduleID, ScheduleTypes oScheduleTypes)
		{
            bool bSucceeded = false;
            bool bCNC = false;
            // Both CNC values are filled through out parameters by ValidationForCNCIntegration,
            // and only when a selected machine file is CNC related.
            ArrayList arCNCViewTagItems = null;
            string strMachineNameCNC = string.Empty;
            // Stays empty unless a direct release populates view filter IDs, and the finally block
            // purges only a non-empty value.
            string sViewFilterIDs = "";

            try
            {
                // Five timers, one per release phase, all tagged later with the batch ID so they
                // can be saved together.
                PerformanceData oPerSavePaperwork = new PerformanceData(PerformanceDataType.ReleaseShowForm);
                PerformanceData oPerReleaseToWIP = new PerformanceData(PerformanceDataType.ReleaseAll);
                PerformanceData oPerRunBinLogic = new PerformanceData(PerformanceDataType.ReleaseBinning);
                PerformanceData oPerUpdateMIntegration = new PerformanceData(PerformanceDataType.ReleaseMachineFiles);
                PerformanceData oPerSavePaperForm = new PerformanceData(PerformanceDataType.ReleasePaperwork);

                // determine the number of workorders
                oPerSavePaperwork.Size = viewTagItems.Count;
                // Every timer's Size is the count before started items are removed, so it can
                // exceed the number actually released.
                oPerReleaseToWIP.Size = viewTagItems.Count;
                oPerRunBinLogic.Size = viewTagItems.Count;
                oPerSavePaperForm.Size = viewTagItems.Count;
                oPerUpdateMIntegration.Size = viewTagItems.Count;

                // This timer covers only building the dialog's data; it ends before ShowDialog, so
                // the time the user spends in the dialog is not counted.
                oPerSavePaperwork.StartDate = DateTime.Now;

                ViewBatch oBatch = new ViewBatch();
                // The batch name comes from the current master schedule. It is kept in
                // m_sBatchName for other members, and it is the key used later to look up the
                // batch ID.
                oBatch.Name = m_oDataAccess.GetNextBatchNumber(m_oCurrentMasterSchedule.ScheduleID);
                m_sBatchName = oBatch.Name;


                FormRelease oFormRelease = new FormRelease();
                LinkToReportListGroupList report = new LinkToReportListGroupList();
                // Link report groups are loaded only when the configuration allows modifying
                // schedule link reports; otherwise the dialog gets an empty list.
                if (m_oConfig.CanModifyScheduleLinkReport)
                {
                    report = m_oDataAccess.GetAllLinkToReportListGroupByScheduleLinkType(scheduleID);
                }


                // The three report types are fetched in one call, and FindDataAllReports then
                // splits the result by type into the pack list, machine paperwork and label inputs
                // of the dialog.
                ArrayList arActiveTypes = new ArrayList();
                arActiveTypes.Add(SchedulerActiveReportTypes.PackList);
                arActiveTypes.Add(SchedulerActiveReportTypes.MachinePaperwork);
                arActiveTypes.Add(SchedulerActiveReportTypes.LabelInterfaceProcedure);

                ArrayList oReports = this.m_oDataAccess.GetScheduleReportsForMasterSchedule(scheduleID, arActiveTypes, Guid.Empty.ToString());

                oFormRelease.Initialize(m_eCurrentViewType, this.m_oDataAccess.GetAllCompanyShifts(), MyUtilities.FindDataAllReports(oReports, SchedulerActiveReportTypes.PackList, scheduleID), this.m_oDataAccess.GetMachinesScheduleForMasterScheduleByScheduleID(scheduleID), MyUtilities.FindDataAllReports(oReports, SchedulerActiveReportTypes.MachinePaperwork, scheduleID), MyUtilities.FindDataAllReports(oReports, SchedulerActiveReportTypes.LabelInterfaceProcedure, scheduleID), oBatch.Name, report,m_oConfig);

                oPerSavePaperwork.EndDate = DateTime.Now;

                // Modal call; every selection below must be read from the form before it is closed
                // and disposed a few lines later.
                DialogResult result = oFormRelease.ShowDialog(this);

                ArrayList arOCR = oFormRelease.SelectedPaperwork;

                ArrayList arMFile = oFormRelease.SelectedMachines;
                ArrayList arLFile = oFormRelease.SelectedLabels;
                ArrayList arCutList = oFormRelease.SelectedCutList;

                bool bReleasePaperwork = oFormRelease.ReleasePaperwork;
                bool bReleaseMachines = oFormRelease.ReleaseMachines;
                bool bReleaseLabels = oFormRelease.ReleaseLabels;
                bool bReleaseCutList = oFormRelease.ReleaseCutList;

                DateTime released = oFormRelease.StartDate;


                string shiftID = "";

                // The shift ID format depends on the schema. FENMERO uses integer IDs and defaults to
                // "0". The other schema uses GUIDs and defaults to Guid.Empty when no shift was
                // picked.
                if (m_oConfig.UseFENMEROSchema)
                {
                    shiftID = "0";
                    if (oFormRelease.Shift != null)
                    {
                        NameInt shift = (NameInt) oFormRelease.Shift;
                        shiftID = shift.ID.ToString();
                    }
                }
                else
                {
                    shiftID = Guid.Empty.ToString();
                    if (oFormRelease.Shift != null)
                    {
                        NameGUID shift = (NameGUID) oFormRelease.Shift;
                        shiftID = shift.ID.ToString();
                    }
                }


                // Start and completion dates of the batch are both set to the dialog's start date.
                oBatch.StartDate = oFormRelease.StartDate;
                oBatch.CompletionDate = oFormRelease.StartDate;
                oBatch.Notes = oFormRelease.Notes;
                // The dialog is released before the long-running work, so nothing after this point
                // may read oFormRelease.
                oFormRelease.Close();
                oFormRelease.Dispose();
                oFormRelease = null;

                // Repaints the area the dialog covered before the wait cursor and the release work
                // begin.
                this.Refresh();

                if (result == DialogResult.OK)
                {
                    oPerReleaseToWIP.StartDate = DateTime.Now;

                    // Runs before any release work starts, so it precedes every data change below.
                    AbortThreadAll();

                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                    // Do the background portion
                    bSucceeded = true;

                    //first remove released items
                    object viewTagIDs = new ArrayList();

                    // Collects the SequenceID of every selected tag; the started-items check, the
                    // release queue and the direct release all work on these IDs rather than on
                    // the tags.
                    for (int i = 0; i < viewTagItems.Count; i++)
                    {
                        IViewTag tag = (IViewTag)viewTagItems[i];
                        ((ArrayList)viewTagIDs).Add(tag.SequenceID);
                    }

                    bool bContinue = true;
                    // The prompt text treats these as items already at WIP or beyond.
                    // ArrayList.Remove below drops only the first equal entry, and an ID not found
                    // in the list is ignored.
                    List<string> ltStarted = m_oDataAccess.GetStartedItemsToBeReleased(viewTagIDs, oScheduleTypes, m_oCurrentMasterSchedule);


                    if (ltStarted.Count > 0)
                    {
                        DialogResult mResult = ZALDETIABox.Show("Some of the selected assemblies or work orders already have a status of WIP or beyond. Would you still like to release the remaining assemblies or work orders?",
                            "Release To WIP", MessageBoxButtons.YesNo);

                        // Yes releases the rest; No skips the release entirely, although
                        // bSucceeded is already true.
                        if (mResult == DialogResult.Yes)
                        {
                            foreach (string sTagID in ltStarted)
                            {
                                ((ArrayList)viewTagIDs).Remove(sTagID);
                            }
                        }
                        else
                        {
                            bContinue = false;
                        }
                    }

                    // Example: five items are selected, all five have started, and the user
                    // answers Yes. The list is then empty, nothing is queued or released, and no
                    // end time is recorded for the overall timer.
                    if (bContinue && ((ArrayList)viewTagIDs).Count > 0)
                    {
                        // The background queue is used only for Assembly schedules. Paperwork,
                        // cut list and label formats go to the queue as one combined list, while
                        // machine files are passed separately.
                        if (m_oConfig.BackgroundReleaseSchedules && oScheduleTypes == ScheduleTypes.Assembly)
                        {
                            // Clones keep the dialog's lists unchanged. The combined order is
                            // paperwork, then cut lists, then labels.
                            ArrayList arAllFormatsSelected = (ArrayList)arOCR.Clone();
                            arAllFormatsSelected.AddRange((ArrayList)arCutList.Clone());
                            arAllFormatsSelected.AddRange((ArrayList)arLFile.Clone());
                            m_oDataAccess.AddToScheduleReleaseQueue((ArrayList)viewTagIDs, oBatch,
                                m_clsAppObject.User.UserID,
                                m_clsAppObject.User.MachineID,
                                shiftID, oScheduleTypes, 1, m_oCurrentMasterSchedule.ScheduleID, arAllFormatsSelected, arMFile);	
                        }
                        else
                        {
                            // View filter IDs must exist before the reports and machine files
                            // below, which receive sViewFilterIDs. The finally block purges them
                            // even if a step fails.
                            sViewFilterIDs = m_oDataAccess.PopulateViewFilterIDs((ArrayList)viewTagIDs);
                            // The ID list and the batch are passed by ref, so the reports and
                            // machine files below use whatever this call leaves in viewTagIDs and
                            // oBatch.
                            m_oDataAccess.ReleaseScheduleToWIP(ref viewTagIDs, ref oBatch, m_clsAppObject.User.UserID.ToString(),
                                m_clsAppObject.User.MachineID.ToString(), shiftID,
                                oScheduleTypes, m_oCurrentMasterSchedule.ScheduleID);

                            oPerRunBinLogic.StartDate = DateTime.Now;
                            // Bin logic is given the original tag list, which still includes items
                            // dropped as already started.
                            this.RunBinLogic(scheduleID, viewTagItems);
                            oPerRunBinLogic.EndDate = DateTime.Now;

                            // Reports run when any of the three report flags is set; machine files
                            // are handled separately by their own flag.
                            if (bReleasePaperwork || bReleaseLabels || bReleaseCutList)
                            {
                                oPerSavePaperForm.StartDate = DateTime.Now;
                                // Status is always AssemblyStatus.WIP here, not the assemblyStatus
                                // parameter.
                                PrintReleaseReports(view, AssemblyStatus.WIP, arOCR, arLFile, arCutList, (ArrayList)viewTagIDs, oBatch, m_oCurrentMasterSchedule.ScheduleID.ToString(), oScheduleTypes, m_oCurrentMasterSchedule.Name, sViewFilterIDs);
                                oPerSavePaperForm.EndDate = DateTime.Now;
                            }
                        
                            if (bReleaseMachines)
                            {
                                oPerUpdateMIntegration.StartDate = DateTime.Now;

                                // CNC handling is considered only when at least one machine file
                                // is selected; otherwise bCNC stays false.
                                if (arMFile.Count > 0)
                                {
                                    //CNC Integration
                                    bCNC = IsRelatedToCNCIntegration(arMFile);
                                }

                                if (bCNC)
                                {
                                    ValidationForCNCIntegration(viewTagItems, out arCNCViewTagItems, out strMachineNameCNC);
                                }

                                // CNC files are written in two cases. In the first, validation
                                // returned a non-empty tag list and an empty machine name, for
                                // example three tags and "". In the second, it returned no list
                                // but a machine name. A list together with a name, or an empty
                                // list, skips CNC output.
                                if (
                                    (arCNCViewTagItems != null && arCNCViewTagItems.Count > 0 && bCNC != false && strMachineNameCNC.Equals(string.Empty))
                                        ||
                                    (arCNCViewTagItems == null && bCNC != false && !strMachineNameCNC.Equals(string.Empty))
                                    )
                                {
                                    // A CNC failure only warns; the regular machine files and the
                                    // rest of the release still proceed.
                                    if (!OutputCNCMachineFiles(arCNCViewTagItems, strMachineNameCNC))
                                    {
                                        ZALDETIABox.Show("Failed to create CNC file(s)\nContinue Releasing...", "Warning");
                                    }
                                }

                                // Regular machine files are written whenever machine release was
                                // chosen, whether or not CNC files were produced. The empty string
                                // is passed where the related-schedules release passes the
                                // schedule index.
                                OutputMachineFiles(view, arMFile, oBatch.ID, string.Empty, m_oCurrentMasterSchedule.ScheduleID.ToString(), oScheduleTypes, sViewFilterIDs);
                                oPerUpdateMIntegration.EndDate = DateTime.Now;
                            }

                        }
                        // Recorded for both background and direct release, but only when items
                        // remained to release.
                        oPerReleaseToWIP.EndDate = DateTime.Now;
                    }
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
                else
                {
                    bSucceeded = false;
                }

                // The batch ID is looked up by batch name after the release. In non-background
                // mode FENMERO reads the BatchID column and the other schema reads BID. In background
                // mode the processing table is read. If no row is found, oBatch.ID stays unset.
                DataTable dtBatchesProcessed = null;

                if (!m_oConfig.BackgroundReleaseSchedules)
                {
                    // The lookup uses the scheduleID parameter together with the batch name
                    // generated before the dialog opened.
                    dtBatchesProcessed = m_oDataAccess.GetBatchesProcessed(scheduleID, oBatch.Name);
                    if (m_oConfig.UseFENMEROSchema)
                    {
                        //FENMERO
                        if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BatchID"] != DBNull.Value)
                        {
                            oBatch.ID = dtBatchesProcessed.Rows[0]["BatchID"].ToString();
                        }
                    }
                    else
                    {
                        //ASISOL
                        if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BID"] != DBNull.Value)
                        {
                            oBatch.ID = dtBatchesProcessed.Rows[0]["BID"].ToString();
                        }
                    }
                }
                else
                {
                    dtBatchesProcessed = m_oDataAccess.GetBatchesProcessing(scheduleID, oBatch.Name);

                    if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BatchID"] != DBNull.Value)
                    {
                        oBatch.ID = dtBatchesProcessed.Rows[0]["BatchID"].ToString();
                    }
                }

                // All five timers carry the same batch ID, whether or not a row was found for it.
                oPerSavePaperwork.Identifier = oBatch.ID;
                oPerReleaseToWIP.Identifier = oBatch.ID;
                oPerRunBinLogic.Identifier = oBatch.ID;
                oPerUpdateMIntegration.Identifier = oBatch.ID;
                oPerSavePaperForm.Identifier = oBatch.ID;

                // The overall, dialog and bin logic timers are always saved, even on Cancel or in
                // background mode when their dates were never set.
                List<PerformanceData> arPerData = new List<PerformanceData>();
                arPerData.Add(oPerReleaseToWIP);
                arPerData.Add(oPerSavePaperwork);
                arPerData.Add(oPerRunBinLogic);

                // The machine file and paperwork timers are saved only when their StartDate
                // differs from DateTime.MinValue, the value checked as meaning the phase never
                // ran.
                if (oPerUpdateMIntegration.StartDate != DateTime.MinValue)
                    arPerData.Add(oPerUpdateMIntegration);

                if (oPerSavePaperForm.StartDate != DateTime.MinValue)
                    arPerData.Add(oPerSavePaperForm);

                this.m_oDataAccess.SavePerformanceData(arPerData);

                //cleanup
                arOCR = null;
                arMFile = null;
                arLFile = null;
                arCutList = null;
            }
            catch (Exception ex)
            {
                // The error dialog is shown modally and disposed, and the method reports failure
                // instead of rethrowing.
                ZALDETIA.Errorhandler.ErrorHandler oError = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
                bSucceeded = false;
            }
            finally
            {
                // Runs after success, cancel or exception, so view filter IDs created for a direct
                // release are always purged.
                if (!m_oConfig.BackgroundReleaseSchedules && sViewFilterIDs.Length > 0)
                {
                    m_oDataAccess.PurgeViewFilterIDs(sViewFilterIDs);
                }
            }

            return bSucceeded;

		}

        
        /// <summary>
        /// Release for a group of related schedules. One dialog collects per-schedule selections,
        /// and each related schedule is then processed in turn with its own queue entry or its own
        /// bin logic, reports and machine files. The return value follows the same rules as
        /// DoReleaseToWIPNew.
        /// </summary>
        private bool DoReleaseToWIPRelatedSchedules(MasterScheduleList RelatedSched, IView view, ArrayList viewTagItems, AssemblyStatus assemblyStatus, ViewTypes viewType, int scheduleID)
        {
            bool bSucceeded = false;
           string sViewFilterIDs = "";
            // Sum of released sequences across all related schedules; it becomes the Size of the
            // two overall timers.
            int iLimit = 0;

            try
            {
                PerformanceData oPerSavePaperwork = new PerformanceData(PerformanceDataType.ReleaseShowForm);
                PerformanceData oPerReleaseToWIP = new PerformanceData(PerformanceDataType.ReleaseAll);

                // Holds three timers per schedule released directly, plus the two overall timers
                // added at the end; everything is saved in one call.
                List<PerformanceData> arPerData = new List<PerformanceData>();

                oPerSavePaperwork.StartDate = DateTime.Now;

                ViewBatch oBatch = new ViewBatch();
                // The batch name here comes from the scheduleID parameter rather than from the
                // current master schedule.
                oBatch.Name = m_oDataAccess.GetNextBatchNumber(scheduleID);
                m_sBatchName = oBatch.Name;

                FormReleaseRelatedSchedules formReleaseRelatedSchedule = new FormReleaseRelatedSchedules();

                // The four report list arguments are null; the dialog receives m_oDataAccess,
                // RelatedSched and the selected tags instead.
                formReleaseRelatedSchedule.Initialize(m_oConfig, this.ParentForm.Icon, m_oDataAccess, RelatedSched, 
                    m_eCurrentViewType, this.m_oDataAccess.GetAllCompanyShifts(), null, null, null, null, oBatch.Name, viewTagItems, m_oCurrentMasterSchedule);

                oPerSavePaperwork.EndDate = DateTime.Now;

               DialogResult resRelSchedule = formReleaseRelatedSchedule.ShowDialog(this);

                // Hide the form
                formReleaseRelatedSchedule.Hide();

                // pop up Refresh
                this.Refresh();

                if (resRelSchedule == DialogResult.OK)
                {
                    oPerReleaseToWIP.StartDate = DateTime.Now;

                    AbortThreadAll();

                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;

                    // Do the background portion
                    bSucceeded = true;

                    // Kept as object so it can be passed by ref to ReleaseScheduleToWIP, and cast
                    // back on every use.
                    Object oMasterScheduleAssemblyList = formReleaseRelatedSchedule.MasterScheduleAssemblyList;

                    WOSortList oWOSort = formReleaseRelatedSchedule.WOSortList;                
                 
                    bool ApplyWOSort = false;

                    // WO Sort uniqueID for Work Orders
                    string WOGrp = string.Empty;

                    // The grouping instruction of the first related schedule is used as the work
                    // order group for every schedule; it stays empty when the list is empty.
                    if (((MasterScheduleAssemblyList)oMasterScheduleAssemblyList).Count > 0)
                    {
                        WOGrp = ((MasterScheduleAssemblyList)oMasterScheduleAssemblyList)[0].MasterScheduleObj.GroupingAssemblyInstruction;
                    }
               
                   
                    ViewBatch oBatchRelated = new ViewBatch();

                    DateTime dtReleased = formReleaseRelatedSchedule.StartDate;

                    string shiftID = "";

                    // The shift ID uses the same schema-dependent defaults as the single-schedule
                    // release.
                    if (m_oConfig.UseFENMEROSchema)
                    {
                        shiftID = "0";
                        if (formReleaseRelatedSchedule.Shift != null)
                        {
                            NameInt shift = (NameInt)formReleaseRelatedSchedule.Shift;
                            shiftID = shift.ID.ToString();
                        }
                    }
                    else
                    {
                        shiftID = Guid.Empty.ToString();
                        if (formReleaseRelatedSchedule.Shift != null)
                        {
                            NameGUID shift = (NameGUID)formReleaseRelatedSchedule.Shift;
                            shiftID = shift.ID.ToString();
                        }
                    }

                    oBatchRelated.StartDate = dtReleased;
                    oBatchRelated.CompletionDate = dtReleased;
                    oBatchRelated.Notes = formReleaseRelatedSchedule.Notes;

                    // A direct release runs one call for all related schedules, with
                    // ScheduleTypes.Assembly and an empty-GUID schedule ID. In background mode
                    // this is skipped, and each schedule is queued inside the loop instead.
                    if (!m_oConfig.BackgroundReleaseSchedules)
                    {
                        this.m_oDataAccess.ReleaseScheduleToWIP(ref oMasterScheduleAssemblyList, 
                            ref oBatchRelated, 
                            this.m_clsAppObject.User.UserID.ToString(),
                            this.m_clsAppObject.User.MachineID.ToString(), 
                            shiftID, 
                            ScheduleTypes.Assembly, 
                            Guid.Empty.ToString());
                    }

                    // The index i must line up with the dialog's per-schedule getters such as
                    // SelectedPaperwork(i).
                    for (int i = 0; i < ((MasterScheduleAssemblyList)oMasterScheduleAssemblyList).Count; i++)
                    {
                        
                        MasterScheduleAssembly MSA = ((MasterScheduleAssemblyList)oMasterScheduleAssemblyList)[i];
                        MasterSchedule oMasterSched = MSA.MasterScheduleObj;

                        ArrayList SequencesOfePMSs = new ArrayList(MSA.AssemblySequencesObj);                      

                        // Only the first schedule decides ApplyWOSort, and the value then holds
                        // for all later ones. Example: if the first schedule has it off and the
                        // second on, no work order sort is applied.
                        if (i == 0)
                        {
                            if (oMasterSched.ApplyWOSort == true)
                            {
                                ApplyWOSort = true;
                            }
                        }

                        // A schedule with no sequences is skipped completely: it gets no queue
                        // entry, no reports and no timers.
                        if (SequencesOfePMSs.Count > 0)
                        {
                            ArrayList selectedSchedsIDs = new ArrayList();
                            selectedSchedsIDs.Add(oMasterSched.ScheduleID);

                            ArrayList arOCR = formReleaseRelatedSchedule.SelectedPaperwork(i);


                            ArrayList arMFile = formReleaseRelatedSchedule.SelectedMachines(i);
                            ArrayList arLFile = formReleaseRelatedSchedule.SelectedLabels(i);
                            ArrayList arCutList = formReleaseRelatedSchedule.SelectedCutLists(i);

                            bool bReleasePaperwork = formReleaseRelatedSchedule.ReleasePaperwork(i);
                            bool bReleaseMachines = formReleaseRelatedSchedule.ReleaseMachines(i);
                            bool bReleaseLabels = formReleaseRelatedSchedule.ReleaseLabels(i);
                            bool bReleaseCutList = formReleaseRelatedSchedule.ReleaseCutLists(i);                            


                            ArrayList oSequences = new ArrayList();
                            ArrayList aseqIds = new ArrayList();
                            // Bin logic needs AssemblySequence objects that carry only the ID,
                            // while the queue, filters and reports need the plain ID list.
                            foreach (AssemblySequenceArray seq in SequencesOfePMSs)
                            {
                                AssemblySequence oSeq = new AssemblySequence();
                                oSeq.AssemblySequenceID = seq.AssemblySequenceID;
                                oSequences.Add(oSeq);
                                aseqIds.Add(seq.AssemblySequenceID);
                            }
                            iLimit += SequencesOfePMSs.Count;

                            // Each schedule is queued with its own type and ID, and all of them
                            // share the batch built from the dialog's date and notes.
                            if (this.m_oConfig.BackgroundReleaseSchedules)
                            {
                                ArrayList arAllFormatsSelected = (ArrayList)arOCR.Clone();
                                arAllFormatsSelected.AddRange((ArrayList)arCutList.Clone());
                                arAllFormatsSelected.AddRange((ArrayList)arLFile.Clone());


                                this.m_oDataAccess.AddToScheduleReleaseQueue(aseqIds, oBatchRelated,
                                    this.m_clsAppObject.User.UserID,
                                    this.m_clsAppObject.User.MachineID,
                                    shiftID, 
                                    oMasterSched.ScheduleType, 
                                    1,
                                    oMasterSched.ScheduleID,
                                    arAllFormatsSelected, arMFile);	
                            }

                            else
                            {

                                // Each schedule gets its own filter IDs, which replace the
                                // previous value and are purged at the end of this iteration.
                                sViewFilterIDs = this.m_oDataAccess.PopulateViewFilterIDs(aseqIds);
                                //use for generating Paperwork reports
                                oBatchRelated = new ViewBatch();

                                if (MSA.BatchObj != null)
                                {
                                    oBatchRelated.ID = MSA.BatchObj.ID.ToString();
                                    oBatchRelated.Name = MSA.BatchObj.Name;
                                    oBatchRelated.StartDate = MSA.BatchObj.StartDate;
                                    oBatchRelated.Notes = MSA.BatchObj.Notes;
                                }

                                //Performance timer
                                PerformanceData oPerRunBinLogic1 = new PerformanceData(PerformanceDataType.ReleaseBinning);
                                PerformanceData oPerUpdateMIntegration1 = new PerformanceData(PerformanceDataType.ReleaseMachineFiles);
                                PerformanceData oPerSavePaperForm1 = new PerformanceData(PerformanceDataType.ReleasePaperwork);

                                arPerData.Add(oPerRunBinLogic1);
                                arPerData.Add(oPerUpdateMIntegration1);
                                arPerData.Add(oPerSavePaperForm1);

                                oPerRunBinLogic1.Identifier = oBatchRelated.ID;
                                oPerUpdateMIntegration1.Identifier = oBatchRelated.ID;
                                oPerSavePaperForm1.Identifier = oBatchRelated.ID;


                                oPerSavePaperForm1.Size = SequencesOfePMSs.Count;
                                oPerRunBinLogic1.Size = SequencesOfePMSs.Count;
                                oPerUpdateMIntegration1.Size = SequencesOfePMSs.Count;

                                oPerRunBinLogic1.StartDate = DateTime.Now;
                                this.RunBinLogicPMS(oMasterSched.ScheduleID, oSequences);
                                oPerRunBinLogic1.EndDate = DateTime.Now;

                                // A view is resolved only when some output is requested; bin logic
                                // has already run either way.
                                if (bReleasePaperwork || bReleaseLabels || bReleaseCutList || bReleaseMachines)
                                {

                                    // Use selected views for each schedule
                                    ViewTypes currentViewType = oMasterSched.ScheduleType == ScheduleTypes.Assembly ? ViewTypes.Assembly : ViewTypes.WorkOrder;
                                    IView selectedView = null;
                                    IView viewSelectedPref = this.GetViewPreferenceRelatedSchedule(oMasterSched.ScheduleID.ToString(), currentViewType);
                                    
                                    if (viewSelectedPref != null && viewSelectedPref.ID != Guid.Empty.ToString() && viewSelectedPref.ID != "0")
                                        selectedView = viewSelectedPref;
                                    else if (oMasterSched.DefaultViewID.ToString() != Guid.Empty.ToString() && oMasterSched.DefaultViewID.ToString() != "0")
                                        selectedView = this.m_oDataAccess.GetView(oMasterSched.DefaultViewID.ToString());
                                    else if (currentViewType.ToString() == "Assembly")
                                        selectedView = ZALDETIA.View.AssemblyView.GenerateDefaultView(m_oConfig.UseFENMEROSchema);
                                    else
                                        selectedView = ZALDETIA.View.LineItemView.GenerateDefaultView();

                                    if (ApplyWOSort)
                                    {
                                        // When the work order sort applies, the view's filter
                                        // columns are cleared before items are loaded.
                                        selectedView.ClearFilterColumns();
                                    }

                                    // Fills the view with this schedule's sequences, using the
                                    // shared work order group and this iteration's filter IDs.
                                    this.m_oDataAccess.GetAssemblySequenceViewItemsWithPaging(selectedView, selectedSchedsIDs, aseqIds, WOGrp, sViewFilterIDs);

                                    // Sorting with WO Sort
                                    if (ApplyWOSort && ((ArrayList)oWOSort).Count > 0)
                                    {
                                        selectedView = this.m_oDataAccess.SortAssemblySequenceByWorkOrderID(selectedView, oWOSort);
                                    }


                                    if (bReleasePaperwork || bReleaseLabels || bReleaseCutList)
                                    {
                                        oPerSavePaperForm1.StartDate = DateTime.Now;
                                        // Unlike the single-schedule release, this passes the
                                        // caller's assemblyStatus and always
                                        // ScheduleTypes.Assembly.
                                        PrintReleaseReportsRelatedSchedule(selectedView,
                                            assemblyStatus, arOCR, arLFile, arCutList, oBatchRelated, aseqIds,
                                             oMasterSched.ScheduleID.ToString(), oWOSort, ApplyWOSort, WOGrp, ScheduleTypes.Assembly, oMasterSched.Name, sViewFilterIDs);
                                        oPerSavePaperForm1.EndDate = DateTime.Now;
                                    }

                                    if (bReleaseMachines)
                                    {
                                        oPerUpdateMIntegration1.StartDate = DateTime.Now;
                                        // Finds the first bound WorkOrderID field; indexOfWONumber
                                        // stays -1 when the view has none.
                                        int indexOfWONumber = -1;
                                        int tt;
                                        for (tt = 0; tt < selectedView.Fields.Count; tt++)
                                        {
                                            ViewField viewField = (ViewField)selectedView.Fields[tt];

                                            if (viewField.FieldType == ViewFieldType.BoundField
                                                && viewField.SchedulerFieldType == SchedulerFieldType.WorkOrderID)
                                            {
                                                indexOfWONumber = tt;
                                                break;
                                            }
                                        }

                                        // The class-level AssBatchOrders is rebuilt for each
                                        // schedule with one "tagID;workOrder" entry per view item.
                                        // For example, tag 42 on work order WO7 gives "42;WO7",
                                        // and "None" replaces the work order when no such field
                                        // exists.
                                        AssBatchOrders = new ArrayList();
                                        // Added for CNC interface
                                        int kk;
                                        AssemblyToScheduleViewTag assemblyToScheduleViewTagCNC;
                                        ViewItem viewItem;

                                        for (kk = 0; kk < selectedView.ViewItems.Count; kk++)
                                        {
                                            viewItem = (ViewItem)selectedView.ViewItems[kk];
                                            // Each view item's Tag must be an
                                            // AssemblyToScheduleViewTag, or the cast throws and
                                            // the catch block ends the release.
                                            assemblyToScheduleViewTagCNC = (AssemblyToScheduleViewTag)viewItem.Tag;


                                            if (indexOfWONumber != -1)
                                            {
                                                AssBatchOrders.Add(assemblyToScheduleViewTagCNC.ID.ToString() + ";" + selectedView.ViewItems[kk].Fields[indexOfWONumber].Value.ToString());

                                            }
                                            else
                                            {
                                                AssBatchOrders.Add(assemblyToScheduleViewTagCNC.ID.ToString() + ";" + "None");
                                            }
                                        }
                                    
                                        // End of CNC interface
                                        this.OutputMachineFiles(selectedView, arMFile, oBatchRelated.ID, i.ToString(), oMasterSched.ScheduleID.ToString(), oMasterSched.ScheduleType, sViewFilterIDs);
                                        oPerUpdateMIntegration1.EndDate = DateTime.Now;
                                    }
                                }

                                // The filter IDs are purged per schedule; the finally block purges
                                // the last value again if it is non-empty.
                                if (sViewFilterIDs.Length > 0)
                                {
                                    this.m_oDataAccess.PurgeViewFilterIDs(sViewFilterIDs);
                                }

                            }

                        }

                    }

                    oPerReleaseToWIP.EndDate = DateTime.Now;
                 
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
                else
                {
                    bSucceeded = false;
                }

                // Sizes are set after the loop because iLimit is known only once every schedule
                // has been counted.
                oPerReleaseToWIP.Size = iLimit;
                oPerSavePaperwork.Size = iLimit;
                DataTable dtBatchesProcessed;

                if (!this.m_oConfig.BackgroundReleaseSchedules)
                {
                    // The batch ID lookup uses the name generated before the dialog, not the
                    // per-schedule batches used for reports.
                    dtBatchesProcessed = this.m_oDataAccess.GetBatchesProcessed(scheduleID, oBatch.Name);

                    if (this.m_oConfig.UseFENMEROSchema)
                    {
                        //FENMERO
                        if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BatchID"] != DBNull.Value)
                        {
                            oBatch.ID = dtBatchesProcessed.Rows[0]["BatchID"].ToString();
                        }
                    }
                    else
                    {
                        //ASISOL
                        if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BID"] != DBNull.Value)
                        {
                            oBatch.ID = dtBatchesProcessed.Rows[0]["BID"].ToString();
                        }
                    }

                }
                else
                {
                    dtBatchesProcessed = this.m_oDataAccess.GetBatchesProcessing(scheduleID, oBatch.Name);
                    if (dtBatchesProcessed.Rows.Count > 0 && dtBatchesProcessed.Rows[0]["BatchID"] != DBNull.Value)
                    {
                        oBatch.ID = dtBatchesProcessed.Rows[0]["BatchID"].ToString();
                    }
                }

                oPerReleaseToWIP.Identifier = oBatch.ID;
                oPerSavePaperwork.Identifier = oBatch.ID;


                // The overall timers are added last, after the per-schedule timers.
                arPerData.Add(oPerReleaseToWIP);
                arPerData.Add(oPerSavePaperwork);

                this.m_oDataAccess.SavePerformanceData(arPerData);

                //cleanup
                formReleaseRelatedSchedule.Close();
                formReleaseRelatedSchedule.Dispose();
                formReleaseRelatedSchedule = null;
                
            }
            catch (Exception ex)
            {

                ZALDETIA.Errorhandler.ErrorHandler oError = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
                bSucceeded = false;
            }
            finally
            {
                // Runs after success, cancel or exception, using the filter IDs from the last
                // schedule processed in direct mode.
                if (sViewFilterIDs.Length > 0)
                {
                    this.m_oDataAccess.PurgeViewFilterIDs(sViewFilterIDs);
                }
            }

            return bSucceeded;

        }

		#endregion

        /// <summary>
        /// The all-items control wins when m_bShowAll is set. Otherwise the current status view
        /// picks the pending, WIP or complete control, and any other status yields null.
        /// </summary>
        private IView GetViewPreferencePMS(string MasterScheduleID, ViewTypes CurrentViewType)
        {
            if (m_bShowAll)
                return allControl1.GetViewPreference(MasterScheduleID);

            switch (m_eCurrentStatusView)
            {
                case AssemblyStatus.Pending:
                    return pendingControl1.GetViewPreference(MasterScheduleID);
                case AssemblyStatus.WIP:
                    return wipControl1.GetViewPreference(MasterScheduleID);
                case AssemblyStatus.Complete:
                    return completeControl1.GetViewPreference(MasterScheduleID);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Same selection as GetViewPreferencePMS, except the pending control uses its
        /// related-schedule preference. A null result makes the caller fall back to the schedule's
        /// default view or a generated one.
        /// </summary>
        private IView GetViewPreferenceRelatedSchedule(string MasterScheduleID, ViewTypes CurrentViewType)
        {
            if (m_bShowAll)
                return allControl1.GetViewPreference(MasterScheduleID);

            switch (m_eCurrentStatusView)
            {
                case AssemblyStatus.Pending:
                    return pendingControl1.GetViewPreferenceRelatedSchedule(MasterScheduleID);
                case AssemblyStatus.WIP:
                    return wipControl1.GetViewPreference(MasterScheduleID);
                case AssemblyStatus.Complete:
                    return completeControl1.GetViewPreference(MasterScheduleID);
                default:
                    return null;
            }
        }

    }
}
