/*
 * Hosts a WinForms screen that lists a schedule's assembly sequences at the top and four tabbed
 * release lists below it: paperwork, machines, labels and cut lists. After construction,
 * InitializeComponentForRelease must run once to hand each tab its items, subscribe to their
 * events and fill the assembly list. When an item is checked in one tab, the link groups are used
 * to check, or flip, related items in the same tab and in the other tabs. The view and print
 * buttons gather checked reports and pass them to ViewReportingLogic, which calls back into
 * GetPathFile to write an XML data file built from the assemblies shown at the top. Public getters
 * let the host read each tab's checked items and release flag.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;
using ZALDETIA.Errorhandler;

using ZALDETIA.View;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class ReleaseToWIPControl : System.Windows.Forms.UserControl
    {
        #region "Form designer variable"

        /// <summary>
        /// Used for view lookups, filter IDs and report data queries in GetPathFile; it is only set
        /// by InitializeComponentForRelease.
        /// </summary>
        private BaseDataAccess m_oDataAccess;
        private SchedulerConfiguration m_Config;
        /// <summary>
        /// Schedule passed to InitializeComponentForRelease; GetPathFile wraps it in a one-element
        /// list for its data queries.
        /// </summary>
        private string m_sScheduleID = "";
        /// <summary>
        /// True for the whole of CheckAuto. Every ItemCheck handler ignores events while it is set,
        /// so the check changes that CheckAuto makes itself do not start a second round of linking.
        /// </summary>
        private bool mSkipCheck = false;
        /// <summary>
        /// Link rules used by the auto-check logic. InitializeComponentForRelease replaces this
        /// with an empty list when the caller passes null, so the null checks later find zero
        /// groups and link nothing.
        /// </summary>
        private LinkToReportListGroupList mLinkToReportListGroupList;

        //get the collections of assembly
        private System.Collections.ArrayList m_alPaperworks;
        /// <summary>
        /// Holds AssemblySequenceArray items that are shown in listViewAssembly. Unlike the other
        /// lists it is kept after initialisation, because GetPathFile reads every item's
        /// AssemblySequenceID.
        /// </summary>
        private System.Collections.ArrayList m_alAssembly;
        /// <summary>
        /// Like m_alPaperworks, this list and the two below it only hold values while
        /// InitializeComponentForRelease runs; they are set back to null once the tabs have been
        /// initialised.
        /// </summary>
        private System.Collections.ArrayList m_alLabels;
        private System.Collections.ArrayList m_alMachines;
        private System.Collections.ArrayList m_alCutLists;

        /// <summary>
        /// Chooses which default view GetPathFile builds when a report has no stored view:
        /// AssemblyView for AssemblyView, and WorkOrderView for any other value.
        /// </summary>
        private ZALDETIA.View.ViewTypes m_eViewType;

        /// <summary>
        /// The getter and release methods look up pages of this control by name ("tpPaperwork",
        /// "tpMachine", "tpLabel", "tpCutList") and cast each page's first control. Page names and
        /// child order must stay as set in InitializeComponent.
        /// </summary>
        private System.Windows.Forms.TabControl tabRelease;
        private System.Windows.Forms.TabPage tpPaperwork;
        private System.Windows.Forms.TabPage tpMachine;
        private System.Windows.Forms.Panel panelTop;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.CheckBox cbxReleaseMedia;
        private System.Windows.Forms.ListView listViewAssembly;
        private System.Windows.Forms.ColumnHeader AssemblySeqNo;
        private System.Windows.Forms.ColumnHeader Status;
        private System.Windows.Forms.ColumnHeader WONo;
        private ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.PaperworkRelease paperworkRelease1;
        private ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.MachineRelease machineRelease1;
        private System.Windows.Forms.TabPage tpLabel;
        private ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.LabelRelease labelRelease1;
        private System.Windows.Forms.TabPage tpCutList;
        private ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.CutListRelease cutlistRelease1;
        private System.Windows.Forms.Panel panelMiddle;

        // Required designer variable.
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Only builds the controls. Data, links and event wiring arrive in
        /// InitializeComponentForRelease, which must be called before the tabs or the report
        /// methods are used.
        /// </summary>
        public ReleaseToWIPControl()
        {
            InitializeComponent();
        }

        // Clean up any resources being used.
        protected override void Dispose(bool disposing)
        {
            // Removes the handlers that InitializeComponentForRelease added. Removing a delegate
            // that was never added does nothing, so this also runs through when initialisation
            // never happened.
            if (disposing)
            {
                if (paperworkRelease1 != null)
                {
                    paperworkRelease1.ItemCheck -= new ItemCheckEventHandler(paperworkRelease1_ItemCheck);
                    paperworkRelease1.ViewPaperwork -= new System.EventHandler(paperworkRelease1_ViewPaperwork);
                    paperworkRelease1.PrintPaperwork -= new System.EventHandler(paperworkRelease1_PrintPaperwork);
                }

                if (machineRelease1 != null)
                {
                    machineRelease1.ItemCheck -= new ItemCheckEventHandler(machineRelease1_ItemCheck);
                }

                if (labelRelease1 != null)
                {
                    labelRelease1.ItemCheck -= new ItemCheckEventHandler(labelRelease1_ItemCheck);
                    labelRelease1.ViewPaperwork -= new System.EventHandler(labelRelease1_ViewPaperwork);
                    labelRelease1.PrintPaperwork -= new System.EventHandler(labelRelease1_PrintPaperwork);
                }

                if (cutlistRelease1 != null)
                {
                    cutlistRelease1.ItemCheck -= new ItemCheckEventHandler(cutlistRelease1_ItemCheck);
                    cutlistRelease1.ViewPaperwork -= new System.EventHandler(cutlistRelease1_ViewPaperwork);
                    cutlistRelease1.PrintPaperwork -= new System.EventHandler(cutlistRelease1_PrintPaperwork);
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #region "Initialize"

        /// <summary>
        /// Stores the shared state, initialises each tab with its list, then subscribes to its
        /// events, and finally fills the assembly list. Each call subscribes again, so calling it
        /// twice makes every handler run twice per event. The indexPos argument is passed on to
        /// PopulateListViewAssemblyAssmLevel.
        /// </summary>
        public void InitializeComponentForRelease(BaseDataAccess oDataAccess, ZALDETIA.View.ViewTypes viewType, string ScheduleID, int indexPos, System.Collections.ArrayList itemcollections, System.Collections.ArrayList alPaperworks, System.Collections.ArrayList alMachines, System.Collections.ArrayList alLabels, System.Collections.ArrayList alCutLists, SchedulerConfiguration oConfig, LinkToReportListGroupList oLinkToReportListGroupList)
        {
            m_eViewType = viewType;

            this.m_oDataAccess = oDataAccess;
            m_sScheduleID = ScheduleID;

            // Starts from an empty list so that mLinkToReportListGroupList is never null after
            // this point, even when the caller passes no links.
            mLinkToReportListGroupList = new LinkToReportListGroupList();
            if (oLinkToReportListGroupList != null) mLinkToReportListGroupList = oLinkToReportListGroupList;

            m_Config = oConfig;

            m_alPaperworks = alPaperworks;
            m_alMachines = alMachines;
            m_alLabels = alLabels;
            m_alCutLists = alCutLists;

            // Initialize runs before the ItemCheck subscription, so any check events that loading
            // may raise are not routed into CheckAuto.
            paperworkRelease1.Initialize(m_alPaperworks);
            paperworkRelease1.ItemCheck += new ItemCheckEventHandler(paperworkRelease1_ItemCheck);
            paperworkRelease1.ViewPaperwork += new System.EventHandler(paperworkRelease1_ViewPaperwork);
            paperworkRelease1.PrintPaperwork += new System.EventHandler(paperworkRelease1_PrintPaperwork);

            machineRelease1.Initialize(m_alMachines);
            machineRelease1.ItemCheck += new ItemCheckEventHandler(machineRelease1_ItemCheck);

            labelRelease1.Initialize(m_alLabels);
            labelRelease1.ItemCheck += new ItemCheckEventHandler(labelRelease1_ItemCheck);
            labelRelease1.ViewPaperwork += new System.EventHandler(labelRelease1_ViewPaperwork);
            labelRelease1.PrintPaperwork += new System.EventHandler(labelRelease1_PrintPaperwork);

            cutlistRelease1.Initialize(m_alCutLists);
            cutlistRelease1.ItemCheck += new ItemCheckEventHandler(cutlistRelease1_ItemCheck);
            cutlistRelease1.ViewPaperwork += new System.EventHandler(cutlistRelease1_ViewPaperwork);
            cutlistRelease1.PrintPaperwork += new System.EventHandler(cutlistRelease1_PrintPaperwork);

            // This sets m_alAssembly to itemcollections. GetPathFile depends on it later, so it is
            // not cleared below.
            PopulateListViewAssemblyAssmLevel(indexPos, m_oDataAccess, ScheduleID, itemcollections);
            // The tabs have already received these lists through Initialize, so this control drops
            // its own references.
            m_alPaperworks = null;
            m_alMachines = null;
            m_alLabels = null;
            m_alCutLists = null;
        }

        #endregion

        #region "ItemCheck"

        /// <summary>
        /// Propagates one item's check change, in two phases. First, within the source tab, items
        /// that ItemID links to under that tab's link type are set to Checked; ItemID's own item is
        /// skipped, and the phase is skipped when that tab's SkipAction is set. Second, in each of
        /// the other tabs, items whose own ID links to ItemID under that tab's type are flipped,
        /// not set. Example: checking machine 7 while machine 3 has a Machine link from "7" to "3"
        /// checks machine 3. A paperwork report with a PaperWork link to "7" becomes checked if it
        /// was unchecked, and unchecked if it was checked.
        /// </summary>
        private void CheckAllListView(string ItemID, ScheduleLinkType oScheduleLinkType, bool Checked)
        {
            if (oScheduleLinkType == ScheduleLinkType.PaperWork)
            {
                if (!paperworkRelease1.SkipAction)
                {
                    for (int i = 0; i < paperworkRelease1.ListDetail.Items.Count; i++)
                    {
                        ListViewItem lvItem = paperworkRelease1.ListDetail.Items[i];
                        // Paperwork, label and cut-list rows must carry an IActiveReport in Tag;
                        // any other Tag makes this cast throw InvalidCastException.
                        IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                        if (ItemID != ActiveReport.ID)
                        {
                            if (CheckOnLinkToReportListGroupList(ScheduleLinkType.PaperWork, ItemID, ActiveReport.ID))
                            {
                                lvItem.Checked = Checked;
                            }
                        }
                    }
                }
            }

            if (oScheduleLinkType == ScheduleLinkType.Machine)
            {
                if (!machineRelease1.SkipAction)
                {
                    for (int i = 0; i < machineRelease1.ListDetail.Items.Count; i++)
                    {
                        ListViewItem lvItem = machineRelease1.ListDetail.Items[i];
                        // Machine rows carry a MachineSchedule; MachineID is turned into a string
                        // so that it can be compared with the string IDs in the links.
                        MachineSchedule machineSchedule = (MachineSchedule)lvItem.Tag;

                        if (ItemID != machineSchedule.MachineID.ToString())
                        {
                            if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Machine, ItemID, machineSchedule.MachineID.ToString()))
                            {
                                lvItem.Checked = Checked;
                            }
                        }
                    }
                }
            }

            if (oScheduleLinkType == ScheduleLinkType.Label)
            {
                if (!labelRelease1.SkipAction)
                {
                    for (int i = 0; i < labelRelease1.ListDetail.Items.Count; i++)
                    {
                        ListViewItem lvItem = labelRelease1.ListDetail.Items[i];
                        IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                        if (ItemID != ActiveReport.ID)
                        {
                            if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Label, ItemID, ActiveReport.ID))
                            {
                                lvItem.Checked = Checked;
                            }
                        }
                    }
                }
            }

            if (oScheduleLinkType == ScheduleLinkType.CutList)
            {
                if (!cutlistRelease1.SkipAction)
                {
                    for (int i = 0; i < cutlistRelease1.ListDetail.Items.Count; i++)
                    {
                        ListViewItem lvItem = cutlistRelease1.ListDetail.Items[i];
                        IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                        if (ItemID != ActiveReport.ID)
                        {
                            if (CheckOnLinkToReportListGroupList(ScheduleLinkType.CutList, ItemID, ActiveReport.ID))
                            {
                                lvItem.Checked = Checked;
                            }
                        }
                    }
                }
            }

            // Second phase. It runs only when the source is not the paperwork tab and looks for
            // links from a paperwork report to ItemID. The From and To order is the reverse of the
            // first phase.
            if (oScheduleLinkType == ScheduleLinkType.Machine || oScheduleLinkType == ScheduleLinkType.Label || oScheduleLinkType == ScheduleLinkType.CutList)
            {
                for (int j = 0; j < paperworkRelease1.ListDetail.Items.Count; j++)
                {
                    ListViewItem lvItem = paperworkRelease1.ListDetail.Items[j];
                    IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                    if (CheckOnLinkToReportListGroupList(ScheduleLinkType.PaperWork, ActiveReport.ID, ItemID))
                    {
                        // This flips the current state and ignores the Checked argument. A linked
                        // item that already matched the source's new state ends up opposite to it.
                        if (lvItem.Checked == false)
                        {
                            lvItem.Checked = true;
                        }
                        else
                        {
                            lvItem.Checked = false;
                        }
                    }
                }
            }


            // Same cross-tab flip for the machine tab. It runs for every source type except
            // Machine and matches Machine links from a machine's ID to ItemID.
            if (oScheduleLinkType == ScheduleLinkType.PaperWork || oScheduleLinkType == ScheduleLinkType.Label || oScheduleLinkType == ScheduleLinkType.CutList)
            {
                for (int j = 0; j < machineRelease1.ListDetail.Items.Count; j++)
                {
                    ListViewItem lvItem = machineRelease1.ListDetail.Items[j];
                    MachineSchedule msItem = (MachineSchedule)lvItem.Tag;

                    if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Machine, msItem.MachineID.ToString(), ItemID))
                    {
                        if (lvItem.Checked == false)
                        {
                            lvItem.Checked = true;
                        }
                        else
                        {
                            lvItem.Checked = false;
                        }
                    }
                }
            }

            // Same cross-tab flip for the label tab. It runs for every source type except Label.
            if (oScheduleLinkType == ScheduleLinkType.Machine || oScheduleLinkType == ScheduleLinkType.PaperWork || oScheduleLinkType == ScheduleLinkType.CutList)
            {
                for (int j = 0; j < labelRelease1.ListDetail.Items.Count; j++)
                {
                    ListViewItem lvItem = labelRelease1.ListDetail.Items[j];
                    IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                    if (CheckOnLinkToReportListGroupList(ScheduleLinkType.Label, ActiveReport.ID, ItemID))
                    {
                        if (lvItem.Checked == false)
                        {
                            lvItem.Checked = true;
                        }
                        else
                        {
                            lvItem.Checked = false;
                        }
                    }
                }
            }

            // Same cross-tab flip for the cut-list tab. It runs for every source type except
            // CutList.
            if (oScheduleLinkType == ScheduleLinkType.Machine || oScheduleLinkType == ScheduleLinkType.Label || oScheduleLinkType == ScheduleLinkType.PaperWork)
            {
                for (int j = 0; j < cutlistRelease1.ListDetail.Items.Count; j++)
                {
                    ListViewItem lvItem = cutlistRelease1.ListDetail.Items[j];
                    IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                    if (CheckOnLinkToReportListGroupList(ScheduleLinkType.CutList, ActiveReport.ID, ItemID))
                    {
                        if (lvItem.Checked == false)
                        {
                            lvItem.Checked = true;
                        }
                        else
                        {
                            lvItem.Checked = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Entry point from the ItemCheck handlers. It finds the row at Index in the tab for
        /// oScheduleLinkType, sets its Checked state, takes its ID and passes that to
        /// CheckAllListView. It does nothing except toggle mSkipCheck when there are no link
        /// groups.
        /// </summary>
        private void CheckAuto(bool Checked, int Index, ScheduleLinkType oScheduleLinkType)
        {
            mSkipCheck = true;

            // Stays as the all-zero GUID string when Index matches no row, for example when Index
            // is past the end of the list; propagation then runs with that value.
            string FromItemID = Guid.Empty.ToString();

            if (mLinkToReportListGroupList != null)
            {
                if (mLinkToReportListGroupList.Count > 0)
                {
                    if (oScheduleLinkType == ScheduleLinkType.Machine)
                    {
                        for (int i = 0; i < machineRelease1.ListDetail.Items.Count; i++)
                        {
                            ListViewItem lvItem = machineRelease1.ListDetail.Items[i];
                            MachineSchedule machineSchedule = (MachineSchedule)lvItem.Tag;

                            // Scanning for i == Index, rather than indexing directly, means an
                            // out-of-range Index simply finds nothing instead of throwing.
                            if (Index == i)
                            {
                                FromItemID = machineSchedule.MachineID.ToString();
                                lvItem.Checked = Checked;
                                break;
                            }
                        }
                    }

                    if (oScheduleLinkType == ScheduleLinkType.PaperWork)
                    {
                        for (int i = 0; i < paperworkRelease1.ListDetail.Items.Count; i++)
                        {
                            ListViewItem lvItem = paperworkRelease1.ListDetail.Items[i];
                            IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                            if (Index == i)
                            {
                                FromItemID = ActiveReport.ID;
                                lvItem.Checked = Checked;
                                break;
                            }
                        }
                    }

                    if (oScheduleLinkType == ScheduleLinkType.Label)
                    {
                        for (int i = 0; i < labelRelease1.ListDetail.Items.Count; i++)
                        {
                            ListViewItem lvItem = labelRelease1.ListDetail.Items[i];
                            IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                            if (Index == i)
                            {
                                FromItemID = ActiveReport.ID;
                                lvItem.Checked = Checked;
                                break;
                            }
                        }
                    }

                    if (oScheduleLinkType == ScheduleLinkType.CutList)
                    {
                        for (int i = 0; i < cutlistRelease1.ListDetail.Items.Count; i++)
                        {
                            ListViewItem lvItem = cutlistRelease1.ListDetail.Items[i];
                            IActiveReport ActiveReport = (IActiveReport)lvItem.Tag;

                            if (Index == i)
                            {
                                FromItemID = ActiveReport.ID;
                                lvItem.Checked = Checked;
                                break;
                            }
                        }
                    }

                    // The same Checked value is passed on; CheckAllListView uses it for the
                    // same-tab phase and flips items in the other tabs.
                    CheckAllListView(FromItemID, oScheduleLinkType, Checked);
                }
            }
            mSkipCheck = false;
        }

        /// <summary>
        /// Returns true when any group of the given type holds a link whose FromItemID and
        /// ToItemID, as strings, equal the arguments. Direction matters: a link from A to B does
        /// not match the query (B, A). The result is false when the list is null or empty, or when
        /// no group of that type matches.
        /// </summary>
        private bool CheckOnLinkToReportListGroupList(ScheduleLinkType oScheduleLinkType, string FromItemID, string ToItemID)
        {
            bool bResult = false;

            if (mLinkToReportListGroupList != null)
            {
                if (mLinkToReportListGroupList.Count > 0)
                {
                    foreach (LinkToReportListGroup oLinkToReportListGroup in mLinkToReportListGroupList)
                    {
                        if (oLinkToReportListGroup.ScheduleLinkType == oScheduleLinkType)
                        {
                            foreach (LinkToReport linkToReport in oLinkToReportListGroup.LinkToReportList)
                            {
                                if (linkToReport.FromItemID.ToString() == FromItemID && linkToReport.ToItemID.ToString() == ToItemID)
                                {
                                    bResult = true;
                                    break;
                                }
                            }
                        }
                        // Stops scanning the remaining groups as soon as a match is found in an
                        // inner list.
                        if (bResult) break;
                    }
                }
            }
            return bResult;
        }

        /// <summary>
        /// Runs CheckAuto with the state the item is about to take, using e.NewValue because
        /// Checked has not changed yet inside ItemCheck. Any value other than Checked, including
        /// Indeterminate, counts as unchecked.
        /// </summary>
        private void paperworkRelease1_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (!mSkipCheck)
            {
                if (e.NewValue == CheckState.Checked)
                {
                    CheckAuto(true, e.Index, ScheduleLinkType.PaperWork);
                }
                else
                    CheckAuto(false, e.Index, ScheduleLinkType.PaperWork);
            }
        }


        #endregion

        #region "ViewReport"
        /// <summary>
        /// Views the reports checked in the paperwork tab. The local list hides the field of the
        /// same name, so the field is not touched.
        /// </summary>
        private void paperworkRelease1_ViewPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alPaperworks = paperworkRelease1.GetCheckedPaperwork();
            ViewReports(m_alPaperworks);
        }

        /// <summary>
        /// Prints the reports checked in the paperwork tab through PrintReports.
        /// </summary>
        private void paperworkRelease1_PrintPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alPaperworks = paperworkRelease1.GetCheckedPaperwork();
            PrintReports(m_alPaperworks);
        }

        /// <summary>
        /// Views the checked cut lists; these go through the same report path as paperwork, using
        /// the IActiveReport items.
        /// </summary>
        private void cutlistRelease1_ViewPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alCutlists = cutlistRelease1.GetCheckedCutLists();
            ViewReports(m_alCutlists);
        }

        private void cutlistRelease1_PrintPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alCutlists = cutlistRelease1.GetCheckedCutLists();
            PrintReports(m_alCutlists);
        }

        /// <summary>
        /// Views the checked labels in the same way.
        /// </summary>
        private void labelRelease1_ViewPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alLabels = labelRelease1.GetCheckedLabels();
            ViewReports(m_alLabels);
        }

        private void labelRelease1_PrintPaperwork(object sender, System.EventArgs e)
        {
            System.Collections.ArrayList m_alLabels = labelRelease1.GetCheckedLabels();
            PrintReports(m_alLabels);
        }

        /// <summary>
        /// Prints all of alReports in one call to ViewReportingLogic, which gets each report's data
        /// file through the GetPathFile callback. The data files are deleted afterwards, and every
        /// report's DataSourceFileName is then cleared so that none of them points at a deleted
        /// file. The list should hold only IActiveReport items, because the clearing loop casts
        /// each one.
        /// </summary>
        private void PrintReports(System.Collections.ArrayList alReports)
        {
            this.Cursor = Cursors.WaitCursor;

            ViewReportingLogic oViewReportingLogic = new ViewReportingLogic(m_oDataAccess, m_Config);
            oViewReportingLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(this.GetPathFile);
            oViewReportingLogic.PrintReportsWithoutCreatingData(alReports);

            oViewReportingLogic.DeleteDataSourceFiles();

            // Clearing runs after DeleteDataSourceFiles, so the names stay available to the logic
            // object while it removes the files.
            foreach (IActiveReport objReport in alReports)
                objReport.DataSourceFileName = "";

            oViewReportingLogic = null;

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Opens each report in turn with one shared ViewReportingLogic. Unlike PrintReports, the
        /// data files are deleted and DataSourceFileName is cleared after every single report. An
        /// empty list only switches the cursor.
        /// </summary>
        private void ViewReports(System.Collections.ArrayList alReports)
        {
            this.Cursor = Cursors.WaitCursor;

            ViewReportingLogic oViewReportingLogic = new ViewReportingLogic(m_oDataAccess, m_Config);
            oViewReportingLogic.ViewReportingLogicGetPathFile += new OnViewReportingLogicGetPathFile(this.GetPathFile);

            foreach (IActiveReport objReport in alReports)
            {
                oViewReportingLogic.ViewReportWithoutCreatingData(objReport);

                oViewReportingLogic.DeleteDataSourceFiles();
                objReport.DataSourceFileName = "";
            }
            oViewReportingLogic = null;

            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Callback that builds a report's XML data file and returns its path. It uses the report's
        /// stored view, or a default view for m_eViewType when none is stored, and fills it with
        /// items for this schedule and every assembly sequence in m_alAssembly. The XML is written
        /// to a new GUID-named .xml file beside the executing assembly. It returns "" when the view
        /// has no items or when any step throws; in that case ErrorHandler shows the exception
        /// first.
        /// </summary>
        private string GetPathFile(int Type, IActiveReport oIActiveReport)
        {
            string strView = string.Empty;
            string filterID = "";
            string DataSourceFile = "";

            ZALDETIA.View.IView oView = null;

            try
            {
                // A null result from GetView is treated as "no stored view" and replaced with a
                // generated default below.
                oView = m_oDataAccess.GetView(oIActiveReport.ViewID.ToString());

                if (oView == null)
                {
                    if (m_eViewType == ZALDETIA.View.ViewTypes.AssemblyView)
                        oView = ZALDETIA.View.AssemblyView.GenerateDefaultView(m_Config.UseFENMEROSchema);
                    else
                        oView = ZALDETIA.View.WorkOrderView.GenerateDefaultView(m_Config.UseFENMEROSchema);
                }

                string FileExecute = System.Reflection.Assembly.GetExecutingAssembly().Location;
                // A fresh GUID per call gives each report its own file, so several reports in one
                // print run do not overwrite each other's data.
                DataSourceFile = Path.GetDirectoryName(FileExecute) + "\\" + Guid.NewGuid().ToString() + ".xml";


                ArrayList AssemblyIDs = new ArrayList();

                // Requires InitializeComponentForRelease to have run. Without it m_alAssembly is
                // null, and the resulting exception goes to the error dialog and an empty path.
                foreach (AssemblySequenceArray iItem in m_alAssembly)
                {
                    AssemblyIDs.Add(iItem.AssemblySequenceID);
                }

                // Registers the assembly IDs and returns a key for them that is passed to the
                // queries below. The finally block purges it.
                filterID = this.m_oDataAccess.PopulateViewFilterIDs(AssemblyIDs);

                ArrayList ScheduleIDs = new ArrayList();
                ScheduleIDs.Add(m_sScheduleID);

                // Type 16 selects the cut-list item query; every other Type value uses the general
                // assembly-sequence query. Both fill oView.ViewItems in place.
                switch (Type)
                {
                    case 16:
                        this.m_oDataAccess.GetAssemblySequenceCutListViewItemsWithPaging(oView, ScheduleIDs, AssemblyIDs, "", filterID);
                        break;
                    default:
                        this.m_oDataAccess.GetAssemblySequenceViewItemsWithPaging(oView, ScheduleIDs, AssemblyIDs, "", filterID);
                        break;
                }


                // An empty string here means "no data". It sends control to the else branch, so
                // callers receive "" instead of a path to an empty file.
                strView = "";
                if (oView.ViewItems.Count > 0)
                    strView = oView.GenerateReportXml(null, m_Config.ViewTagUseColumnName);

                // Removes any file that already has this name before CreateText writes a new one.
                if (System.IO.File.Exists(DataSourceFile)) System.IO.File.Delete(DataSourceFile);

                if (strView.Length > 0)
                {
                    StreamWriter oStreamWriter;
                    oStreamWriter = System.IO.File.CreateText(DataSourceFile);
                    // Add strView to the file.
                    oStreamWriter.Write(strView);
                    // Flush the buffer
                    oStreamWriter.Flush();
                    // Close the file.
                    oStreamWriter.Close();
                    oStreamWriter = null;
                }
                else
                    DataSourceFile = "";
            }
            catch (Exception ex)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
                // On failure the caller gets "" as the path, the same as when there is no data.
                DataSourceFile = "";
            }
            finally
            {
                // Purges the filter IDs on both success and failure. If PopulateViewFilterIDs
                // itself threw, filterID is still "" and nothing is purged.
                if (filterID.Length > 0)
                    this.m_oDataAccess.PurgeViewFilterIDs(filterID);
            }

            return DataSourceFile;
        }

        /// <summary>
        /// Views the checked reports from three tabs, in this order: paperwork, cut lists, labels.
        /// Machines are not included.
        /// </summary>
        public void ViewAllCheckedReports()
        {
            System.Collections.ArrayList m_alCheckedReports = paperworkRelease1.GetCheckedPaperwork();
            m_alCheckedReports.AddRange(cutlistRelease1.GetCheckedCutLists());
            m_alCheckedReports.AddRange(labelRelease1.GetCheckedLabels());

            ViewReports(m_alCheckedReports);
        }

        /// <summary>
        /// Same gathering and order as ViewAllCheckedReports, but it skips PrintReports entirely
        /// when nothing is checked.
        /// </summary>
        public void PrintAllCheckedReports()
        {
            System.Collections.ArrayList m_alCheckedReports = paperworkRelease1.GetCheckedPaperwork();
            m_alCheckedReports.AddRange(cutlistRelease1.GetCheckedCutLists());
            m_alCheckedReports.AddRange(labelRelease1.GetCheckedLabels());

            if (m_alCheckedReports.Count > 0)
                PrintReports(m_alCheckedReports);
        }

        #endregion

        #region "Label Check Event"
        private void labelRelease1_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (!mSkipCheck)
            {

                if (e.NewValue == CheckState.Checked)
                {
                    CheckAuto(true, e.Index, ScheduleLinkType.Label);
                }
                else
                    CheckAuto(false, e.Index, ScheduleLinkType.Label);
            }
        }
        #endregion

        #region "Machine Check Event"

        private void machineRelease1_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (!mSkipCheck)
            {

                if (e.NewValue == CheckState.Checked)
                {
                    CheckAuto(true, e.Index, ScheduleLinkType.Machine);
                }
                else
                    CheckAuto(false, e.Index, ScheduleLinkType.Machine);
            }
        }
        #endregion

        #region "CutList Check Event"
        private void cutlistRelease1_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (!mSkipCheck)
            {

                if (e.NewValue == CheckState.Checked)
                {
                    CheckAuto(true, e.Index, ScheduleLinkType.CutList);
                }
                else
                    CheckAuto(false, e.Index, ScheduleLinkType.CutList);
            }
        }
        #endregion

        #region "Populate Assembly Sequence ListView"

        /// <summary>
        /// Fills the top list with one row per AssemblySequenceArray: work order number, sequence
        /// number and status, in the order of the WONo, AssemblySeqNo and Status columns.
        /// BeginUpdate and EndUpdate hold off redrawing until all rows are in. The list also
        /// becomes m_alAssembly, which GetPathFile reads.
        /// </summary>
        private void PopulateListViewAssemblyAssmLevel(int indexPos, BaseDataAccess m_oDataAccess, string ScheduleID, System.Collections.ArrayList itemcollections)
        {
            m_alAssembly = itemcollections;
            listViewAssembly.BeginUpdate();
            listViewAssembly.Items.Clear();

            for (int i = 0; i < m_alAssembly.Count; i++)
            {
                // Every element of itemcollections must be an AssemblySequenceArray, or this cast
                // throws. An empty list leaves the view empty.
                ListViewItem newitem = listViewAssembly.Items.Add(((AssemblySequenceArray)m_alAssembly[i]).WorkOrderNumber.ToString());
                newitem.SubItems.Add(((AssemblySequenceArray)m_alAssembly[i]).SequenceNumber.ToString());
                newitem.SubItems.Add(((AssemblySequenceArray)m_alAssembly[i]).AssemblyStatus.ToString());
            }
            listViewAssembly.EndUpdate();
        }

        #endregion

        /// <summary>
        /// Replaces the designer text of the select-all checkbox with "Release All " followed by
        /// the given name.
        /// </summary>
        public void NamingLabel(string Naming)
        {
            this.cbxReleaseMedia.Text = "Release All " + Naming;
        }

        /// <summary>
        /// Returns the paperwork tab's checked items, found through the "tpPaperwork" page's first
        /// control. The list is whatever GetCheckedPaperwork returns.
        /// </summary>
        public System.Collections.ArrayList GetCheckedItemsPaperWorks()
        {
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            PaperworkRelease tc = new PaperworkRelease();
            tc = (PaperworkRelease)tabRelease.TabPages["tpPaperwork"].Controls[0];
            list = tc.GetCheckedPaperwork();
            tc = null;
            return list;
        }

        /// <summary>
        /// Same lookup for the label tab, through the "tpLabel" page.
        /// </summary>
        public System.Collections.ArrayList GetCheckedItemsLabels()
        {
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            LabelRelease tc = new LabelRelease();
            tc = (LabelRelease)tabRelease.TabPages["tpLabel"].Controls[0];
            list = tc.GetCheckedLabels();
            tc = null;
            return list;
        }

        /// <summary>
        /// Same lookup for the cut-list tab, through the "tpCutList" page.
        /// </summary>
        public System.Collections.ArrayList GetCheckedItemsCutLists()
        {
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            CutListRelease tc = new CutListRelease();
            tc = (CutListRelease)tabRelease.TabPages["tpCutList"].Controls[0];
            list = tc.GetCheckedCutLists();
            tc = null;
            return list;
        }

        /// <summary>
        /// Same lookup for the machine tab. This is the only getter that returns machine items,
        /// because the view and print paths leave machines out.
        /// </summary>
        public System.Collections.ArrayList GetCheckedItemsMachines()
        {
            System.Collections.ArrayList list = new System.Collections.ArrayList();
            MachineRelease tc = new MachineRelease();
            tc = (MachineRelease)tabRelease.TabPages["tpMachine"].Controls[0];
            list = tc.GetCheckedMachines();
            tc = null;
            return list;
        }
        /// <summary>
        /// Reads the paperwork tab's ReleasePaperwork flag through the same by-name page lookup.
        /// </summary>
        public bool ReleasePaperwork()
        {
            PaperworkRelease tc = new PaperworkRelease();
            tc = (PaperworkRelease)tabRelease.TabPages["tpPaperwork"].Controls[0];
            return tc.ReleasePaperwork;
        }

        /// <summary>
        /// Reads the machine tab's ReleaseMachine flag.
        /// </summary>
        public bool ReleaseMachines()
        {
            MachineRelease tc = new MachineRelease();
            tc = (MachineRelease)tabRelease.TabPages["tpMachine"].Controls[0];
            return tc.ReleaseMachine;
        }
        /// <summary>
        /// Reads the label tab's ReleaseLabel flag.
        /// </summary>
        public bool ReleaseLabels()
        {
            LabelRelease tc = new LabelRelease();
            tc = (LabelRelease)tabRelease.TabPages["tpLabel"].Controls[0];
            return tc.ReleaseLabel;
        }
        /// <summary>
        /// Reads the cut-list tab's ReleaseCutList flag.
        /// </summary>
        public bool ReleaseCutLists()
        {
            CutListRelease tc = new CutListRelease();
            tc = (CutListRelease)tabRelease.TabPages["tpCutList"].Controls[0];
            return tc.ReleaseCutList;
        }

        /// <summary>
        /// Sets Checked on every item from index 1 onward, so the first item keeps its state. A
        /// list with zero or one item is left unchanged.
        /// </summary>
        private void MarkAllItems(ListView lv, bool isChecked)
        {
            for (int i = 1; i < lv.Items.Count; i++)
            {
                ListViewItem item = lv.Items[i];
                item.Checked = isChecked;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the layout: the assembly list in panelTop, the select-all checkbox in
        /// panelMiddle, and the tab control with the four release controls in panelBottom. The tab
        /// page names set here are the keys the getter methods look up.
        /// </summary>
        private void InitializeComponent()
        {
            this.tabRelease = new System.Windows.Forms.TabControl();
            this.tpPaperwork = new System.Windows.Forms.TabPage();
            this.paperworkRelease1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.PaperworkRelease();
            this.tpMachine = new System.Windows.Forms.TabPage();
            this.machineRelease1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.MachineRelease();
            this.tpLabel = new System.Windows.Forms.TabPage();
            this.labelRelease1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.LabelRelease();
            this.tpCutList = new System.Windows.Forms.TabPage();
            this.cutlistRelease1 = new ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised.CutListRelease();
            this.panelTop = new System.Windows.Forms.Panel();
            this.listViewAssembly = new System.Windows.Forms.ListView();
            this.WONo = new System.Windows.Forms.ColumnHeader();
            this.AssemblySeqNo = new System.Windows.Forms.ColumnHeader();
            this.Status = new System.Windows.Forms.ColumnHeader();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.cbxReleaseMedia = new System.Windows.Forms.CheckBox();
            this.panelMiddle = new System.Windows.Forms.Panel();
            this.tabRelease.SuspendLayout();
            this.tpPaperwork.SuspendLayout();
            this.tpMachine.SuspendLayout();
            this.tpLabel.SuspendLayout();
            this.tpCutList.SuspendLayout();
            this.panelTop.SuspendLayout();
            this.panelBottom.SuspendLayout();
            this.panelMiddle.SuspendLayout();
            this.SuspendLayout();
            //
            // tabRelease
            //

            this.tabRelease.Controls.Add(this.tpPaperwork);
            this.tabRelease.Controls.Add(this.tpMachine);
            this.tabRelease.Controls.Add(this.tpLabel);
            this.tabRelease.Controls.Add(this.tpCutList);
            this.tabRelease.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabRelease.Location = new System.Drawing.Point(0, 0);
            this.tabRelease.Name = "tabRelease";
            this.tabRelease.SelectedIndex = 0;
            this.tabRelease.Size = new System.Drawing.Size(592, 244);
            this.tabRelease.TabIndex = 0;
            //
            // tpPaperwork
            //
            this.tpPaperwork.Controls.Add(this.paperworkRelease1);
            this.tpPaperwork.Location = new System.Drawing.Point(4, 22);
            this.tpPaperwork.Name = "tpPaperwork";
            this.tpPaperwork.Padding = new System.Windows.Forms.Padding(3);
            this.tpPaperwork.Size = new System.Drawing.Size(584, 218);
            this.tpPaperwork.TabIndex = 0;
            this.tpPaperwork.Text = "Paperwork Release";
            this.tpPaperwork.UseVisualStyleBackColor = true;
            //
            // paperworkRelease1
            //
            this.paperworkRelease1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.paperworkRelease1.Location = new System.Drawing.Point(3, 3);
            this.paperworkRelease1.Name = "paperworkRelease1";
            this.paperworkRelease1.Size = new System.Drawing.Size(578, 212);
            this.paperworkRelease1.SkipAction = false;
            this.paperworkRelease1.TabIndex = 0;
            //
            // tpMachine
            //
            this.tpMachine.Controls.Add(this.machineRelease1);
            this.tpMachine.Location = new System.Drawing.Point(4, 22);
            this.tpMachine.Name = "tpMachine";
            this.tpMachine.Padding = new System.Windows.Forms.Padding(3);
            this.tpMachine.Size = new System.Drawing.Size(584, 218);
            this.tpMachine.TabIndex = 1;
            this.tpMachine.Text = "Machine Release";
            this.tpMachine.UseVisualStyleBackColor = true;
            //
            // machineRelease1
            //
            this.machineRelease1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.machineRelease1.Location = new System.Drawing.Point(3, 3);
            this.machineRelease1.Name = "machineRelease1";
            this.machineRelease1.Size = new System.Drawing.Size(578, 212);
            this.machineRelease1.SkipAction = false;
            this.machineRelease1.TabIndex = 0;
            //
            // tpLabel
            //
            this.tpLabel.Controls.Add(this.labelRelease1);
            this.tpLabel.Location = new System.Drawing.Point(4, 22);
            this.tpLabel.Name = "tpLabel";
            this.tpLabel.Padding = new System.Windows.Forms.Padding(3);
            this.tpLabel.Size = new System.Drawing.Size(584, 218);
            this.tpLabel.TabIndex = 2;
            this.tpLabel.Text = "Label Release";
            this.tpLabel.UseVisualStyleBackColor = true;
            //
            // labelRelease1
            //
            this.labelRelease1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.labelRelease1.Location = new System.Drawing.Point(3, 3);
            this.labelRelease1.Name = "labelRelease1";
            this.labelRelease1.Size = new System.Drawing.Size(578, 212);
            this.labelRelease1.SkipAction = false;
            this.labelRelease1.TabIndex = 0;
            //
            // tpCutList
            //
            this.tpCutList.Controls.Add(this.cutlistRelease1);
            this.tpCutList.Location = new System.Drawing.Point(4, 22);
            this.tpCutList.Name = "tpCutList";
            this.tpCutList.Padding = new System.Windows.Forms.Padding(3);
            this.tpCutList.Size = new System.Drawing.Size(584, 218);
            this.tpCutList.TabIndex = 3;
            this.tpCutList.Text = "Cut List Release";
            this.tpCutList.UseVisualStyleBackColor = true;
            //
            // cutlistRelease1
            //
            this.cutlistRelease1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cutlistRelease1.Location = new System.Drawing.Point(3, 3);
            this.cutlistRelease1.Name = "cutlistRelease1";
            this.cutlistRelease1.Size = new System.Drawing.Size(578, 212);
            this.cutlistRelease1.SkipAction = false;
            this.cutlistRelease1.TabIndex = 0;
            //
            // panelTop
            //
            this.panelTop.Controls.Add(this.listViewAssembly);
            this.panelTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelTop.Location = new System.Drawing.Point(0, 0);
            this.panelTop.Name = "panelTop";
            this.panelTop.Size = new System.Drawing.Size(592, 272);
            this.panelTop.TabIndex = 1;
            //
            // listViewAssembly
            //
            this.listViewAssembly.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.WONo,
            this.AssemblySeqNo,
            this.Status});
            this.listViewAssembly.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewAssembly.FullRowSelect = true;
            this.listViewAssembly.Location = new System.Drawing.Point(0, 0);
            this.listViewAssembly.Name = "listViewAssembly";
            this.listViewAssembly.Size = new System.Drawing.Size(592, 272);
            this.listViewAssembly.TabIndex = 30;
            this.listViewAssembly.UseCompatibleStateImageBehavior = false;
            this.listViewAssembly.View = System.Windows.Forms.View.Details;
            //
            // WONo
            //
            this.WONo.Text = "WorkOrder No.";
            this.WONo.Width = 100;
            //
            // AssemblySeqNo
            //
            this.AssemblySeqNo.Text = "Assembly Sequence No.";
            this.AssemblySeqNo.Width = 150;
            //
            // Status
            //
            this.Status.Text = "Status";
            this.Status.Width = 100;
            //
            // panelBottom
            //
            this.panelBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
            this.panelBottom.Controls.Add(this.tabRelease);
            this.panelBottom.Location = new System.Drawing.Point(0, 300);
            this.panelBottom.Name = "panelBottom";
            this.panelBottom.Size = new System.Drawing.Size(592, 244);
            this.panelBottom.TabIndex = 2;
            //
            // cbxReleaseMedia
            //
            this.cbxReleaseMedia.AutoSize = true;
            this.cbxReleaseMedia.Location = new System.Drawing.Point(8, 8);
            this.cbxReleaseMedia.Name = "cbxReleaseMedia";
            this.cbxReleaseMedia.Size = new System.Drawing.Size(240, 17);
            this.cbxReleaseMedia.TabIndex = 3;
            this.cbxReleaseMedia.Text = "Select all Paperwork/Machine/Label/Cut List";
            this.cbxReleaseMedia.UseVisualStyleBackColor = true;
            this.cbxReleaseMedia.CheckedChanged += new System.EventHandler(this.cbxReleaseMedia_CheckedChanged);
            //
            // panelMiddle
            // 
            this.panelMiddle.Controls.Add(this.cbxReleaseMedia);
            this.panelMiddle.Location = new System.Drawing.Point(0, 272);
            this.panelMiddle.Name = "panelMiddle";
            this.panelMiddle.Size = new System.Drawing.Size(592, 28);
            this.panelMiddle.TabIndex = 4;
            //
            // ReleaseToWIPControl
            //
            this.Controls.Add(this.panelMiddle);
            this.Controls.Add(this.panelBottom);
            this.Controls.Add(this.panelTop);
            this.Name = "ReleaseToWIPControl";
            this.Size = new System.Drawing.Size(592, 544);
            this.tabRelease.ResumeLayout(false);
            this.tpPaperwork.ResumeLayout(false);
            this.tpMachine.ResumeLayout(false);
            this.tpLabel.ResumeLayout(false);
            this.tpCutList.ResumeLayout(false);
            this.panelTop.ResumeLayout(false);
            this.panelBottom.ResumeLayout(false);
            this.panelMiddle.ResumeLayout(false);
            this.panelMiddle.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Setting the checkbox fires CheckedChanged only when its value actually changes, and that
        /// handler already checks or unchecks all four tabs. The explicit calls that follow make
        /// sure every tab is updated even when the checkbox already had this value.
        /// </summary>
        public void CheckAll(bool status)
        {
            cbxReleaseMedia.Checked = status;
            machineRelease1.CheckAllMachine(status);
            CheckAllPaperwork(status);
        }

        /// <summary>
        /// Covers the label, paperwork and cut-list tabs but not the machine tab. The cut-list
        /// control's method for this is named CheckAllLabel.
        /// </summary>
        public void CheckAllPaperwork(bool Checked)
        {
            labelRelease1.CheckAllLabel(Checked);
            paperworkRelease1.CheckAllPaperwork(Checked);
            cutlistRelease1.CheckAllLabel(Checked);
        }

        /// <summary>
        /// Applies the checkbox state to all four tabs, including machines. It runs whenever the
        /// user or CheckAll changes the box.
        /// </summary>
        private void cbxReleaseMedia_CheckedChanged(object sender, EventArgs e)
        {
            labelRelease1.CheckAllLabel(cbxReleaseMedia.Checked);
            machineRelease1.CheckAllMachine(cbxReleaseMedia.Checked);
            paperworkRelease1.CheckAllPaperwork(cbxReleaseMedia.Checked);
            cutlistRelease1.CheckAllLabel(cbxReleaseMedia.Checked);
        }

    }
}
