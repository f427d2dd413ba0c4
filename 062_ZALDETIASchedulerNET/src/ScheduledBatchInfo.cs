/*
 * Keeps the settings of a scheduled batch run and, for each child schedule, the machines and
 * reports that belong to it. ScheduledBatchChildScheduleInfo stores machines keyed by MachineID
 * and reports keyed by their string ID. Adding an entry whose key is already present is ignored,
 * so the first one stays, and removing an absent key does nothing. Reports may arrive as
 * SchedulerActiveReport or as CommonLibrary ActiveReport; the latter is copied into a new
 * SchedulerActiveReport with only ID and Name. ScheduledBatchInfo holds the batch settings, its
 * Reports and Machines lists, and a ChildPaperwork dictionary from child schedule ID to one of
 * these containers.
 */
using System.Collections.Generic;
using System.Collections;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class ScheduledBatchChildScheduleInfo
    {
        /// <summary>
        /// Keyed by MachineID, which is why AddMachine drops a second machine whose ID is already
        /// present.
        /// </summary>
        Dictionary<int, Machine> Machines;
        /// <summary>
        /// Keyed by report ID string with the default ordinal, case-sensitive comparison, so IDs
        /// that differ only in case are separate entries.
        /// </summary>
        Dictionary<string, SchedulerActiveReport> Reports;

        public ScheduledBatchChildScheduleInfo()
        {
            Machines = new Dictionary<int, Machine>();
            Reports = new Dictionary<string, SchedulerActiveReport>();
        }

        /// <summary>
        /// Both list constructors run the parameterless one first, so the dictionaries exist before
        /// anything is added. The ICollection and List machine overloads do the same work; C# picks
        /// the List one when the argument's static type is List&lt;Machine&gt;.
        /// </summary>
        public ScheduledBatchChildScheduleInfo(ICollection<Machine> Machines, ArrayList Reports) : this()
        {
            AddMachineList(Machines);
            AddReportList(Reports);
        }

        public ScheduledBatchChildScheduleInfo(List<Machine> Machines, ArrayList Reports) : this()
        {
            AddMachineList(Machines);
            AddReportList(Reports);
        }

        public void AddReportList(ICollection<SchedulerActiveReport> Reports)
        {
            foreach (SchedulerActiveReport o in Reports)
            {
                AddReport(o);
            }
        }

        /// <summary>
        /// Each element of the untyped list is matched by exact runtime type, so subclasses of
        /// either report type are skipped, as are any other objects. A null element throws
        /// NullReferenceException from GetType.
        /// </summary>
        public void AddReportList(ArrayList Reports)
        {
            foreach (object o in Reports)
            {
                if (typeof(SchedulerActiveReport) == o.GetType())
                {
                    AddReport((SchedulerActiveReport)o);
                }
                else if (typeof(ActiveReport) == o.GetType())
                {
                    AddReport((ActiveReport)o);
                }
            }
        }

        public void AddMachineList(ICollection<Machine> Machines)
        {
            foreach (Machine o in Machines)
            {
                AddMachine(o);
            }
        }

        public void AddMachineList(List<Machine> Machines)
        {
            foreach (Machine o in Machines)
            {
                AddMachine(o);
            }
        }

        /// <summary>
        /// Adds the machine only when its MachineID is new; a later machine with the same ID does
        /// not replace the stored one. A null argument throws when MachineID is read.
        /// </summary>
        public void AddMachine(Machine oMachine)
        {
            if (!this.Machines.ContainsKey(oMachine.MachineID))
            {
                this.Machines.Add(oMachine.MachineID, oMachine);
            }
        }

        public void AddReport(SchedulerActiveReport oReport)
        {
            if (!this.Reports.ContainsKey(oReport.ID))
            {
                this.Reports.Add(oReport.ID, oReport);
            }
        }

        /// <summary>
        /// Wraps the library report in a new SchedulerActiveReport carrying just ID and Name, then
        /// adds it through the typed overload. The same duplicate-ID rule applies, and no other
        /// fields of the source report are kept.
        /// </summary>
        public void AddReport(ZALDETIA.CommonLibrary.ActiveReport oReport)
        {
            SchedulerActiveReport oFakeReportLink = new SchedulerActiveReport();
            oFakeReportLink.ID = oReport.ID;
            oFakeReportLink.Name = oReport.Name;
            AddReport(oFakeReportLink);
        }

        public void RemoveMachine(Machine machine)
        {
            RemoveMachine(machine.MachineID);
        }

        /// <summary>
        /// Removes by ID; an unknown ID is ignored rather than raising an error.
        /// </summary>
        public void RemoveMachine(int MachineID)
        {
            if (this.Machines.ContainsKey(MachineID))
            {
                this.Machines.Remove(MachineID);
            }
        }

        public void RemoveReport(SchedulerActiveReport report)
        {
            RemoveReport(report.ID);
        }

        public void RemoveReport(ZALDETIA.CommonLibrary.ActiveReport report)
        {
            RemoveReport(report.ID);
        }

        public void RemoveReport(string ReportID)
        {
            if (this.Reports.ContainsKey(ReportID))
            {
                this.Reports.Remove(ReportID);
            }
        }

        /// <summary>
        /// Returns the dictionary's live value collection, not a copy, so later adds and removes
        /// show up in it. Changing the container while enumerating it throws
        /// InvalidOperationException, and Dictionary defines no enumeration order.
        /// </summary>
        public ICollection<SchedulerActiveReport> GetReports()
        {
            return this.Reports.Values;
        }

        public ICollection<Machine> GetMachines()
        {
            return this.Machines.Values;
        }

        public bool ContainsMachine(Machine machine)
        {
            return ContainsMachine(machine.MachineID);
        }

        public bool ContainsMachine(int MachineID)
        {
            return Machines.ContainsKey(MachineID);
        }

        public bool ContainsReport(SchedulerActiveReport report)
        {
            return ContainsReport(report.ID);
        }

        public bool ContainsReport(ZALDETIA.CommonLibrary.ActiveReport report)
        {
            return ContainsReport(report.ID);
        }

        public bool ContainsReport(string ReportID)
        {
            return this.Reports.ContainsKey(ReportID);
        }
    }

    /// <summary>
    /// Settings for one scheduled batch run. It only holds values and does no validation, date
    /// parsing or scheduling itself.
    /// </summary>
    public class ScheduledBatchInfo
    {
        private int m_iBatchID;
        private string m_sName = "";
        private string m_sEmail = "";
        private int m_sScheduleID;
        private string m_sScheduleName = "";
        private int m_sViewID;
        private string m_sViewName = "";
        private int m_iMaxOrders;
        private int m_iOrdersPerBatch;
        private bool m_KeepWOInBatch;
        private bool m_KeepSOInBatch;
        /// <summary>
        /// Typed as ArrayList, matching the parameter type of ScheduledBatchChildScheduleInfo's
        /// ArrayList constructor and AddReportList overload; elements of any type can be stored
        /// here.
        /// </summary>
        private ArrayList m_oReports = new ArrayList();
        private List<Machine> m_oMachines = new List<Machine>();
        private FilterTypeDateSchedule m_eDateType;
        private ScheduledBatchRecurrenceType m_eRecurrenceType;
        /// <summary>
        /// The start date, start time and last processed value are kept as strings that default to
        /// empty, and this class neither parses nor checks them.
        /// </summary>
        private string m_sStartDate = "";
        private string m_sStartTime = "";
        /// <summary>
        /// The only flag that defaults to true; every other bool field here starts false.
        /// </summary>
        private bool m_IsActive = true;
        private int m_iNumDays;
        private string m_sLastProcessed = "";
        private bool m_UseFromDate;
        /// <summary>
        /// The from and to increments are plain integers with no range check, each paired with its
        /// own Use flag.
        /// </summary>
        private int m_iFromDateIncrement;
        private bool m_UseToDate;
        private int m_iToDateIncrement;
        private bool m_ReleaseChildSchedules;
        private bool m_bIncludeSaturdays;
        private bool m_bIncludeSundays;
        //this is the part of optimized paperwork that catches all the child schedule to report relationships for each child schedule id
        private Dictionary<int, ScheduledBatchChildScheduleInfo> m_oChildPaperwork = new Dictionary<int, ScheduledBatchChildScheduleInfo>();
        private string m_sPaperworkDirectory = "";
        private string m_sPaperworkFileName = "";
        private string m_sPaperworkEmailList = "";
        /// <summary>
        /// default constructor
        /// </summary>
        public ScheduledBatchInfo()
        {
        }
        /// <summary>
        /// batch id
        /// </summary>
        public int BatchID
        {
            get { return m_iBatchID; }
            set { m_iBatchID = value; }
        }
        /// <summary>
        /// get/set name of schedule batch names
        /// </summary>
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        /// <summary>
        /// get/set emails associated with schedule batch
        /// </summary>
        public string Email
        {
            get { return m_sEmail; }
            set { m_sEmail = value; }
        }

        /// <summary>
        /// gets/sets the schedule id of batch
        /// </summary>
        public int ScheduleID
        {
            get { return m_sScheduleID; }
            set { m_sScheduleID = value; }
        }

        public string ScheduleName
        {
            get { return m_sScheduleName; }
            set { m_sScheduleName = value; }
        }

        /// <summary>
        /// gets/sets the view id of batch to export
        /// </summary>
        public int ViewID
        {
            get { return m_sViewID; }
            set { m_sViewID = value; }
        }

        public string ViewName
        {
            get { return m_sViewName; }
            set { m_sViewName = value; }
        }
        /// <summary>
        /// get/set max number of WOs per batch
        /// </summary>
        public int MaxOrders
        {
            get { return m_iMaxOrders; }
            set { m_iMaxOrders = value; }
        }

        /// <summary>
        /// gets/sets the max orders per batch
        /// </summary>
        public int OrdersPerBatch
        {
            get { return m_iOrdersPerBatch; }
            set { m_iOrdersPerBatch = value; }
        }

        /// <summary>
        /// gets/sets keeping WO in same batch
        /// </summary>
        public bool KeepWOInBatch
        {
            get { return m_KeepWOInBatch; }
            set { m_KeepWOInBatch = value; }
        }

        /// <summary>
        /// gets/sets keeping SO in same batch
        /// </summary>
        public bool KeepSOInBatch
        {
            get { return m_KeepSOInBatch; }
            set { m_KeepSOInBatch = value; }
        }

        /// <summary>
        /// gets/sets scheduled batch date type i.e. WO Completion Date, WO Shift Date, Ship To Due Date, Ship To Ship Date, SO Due Date SO Ship Date
        /// </summary>
        public FilterTypeDateSchedule DateType
        {
            get { return m_eDateType; }
            set { m_eDateType = value; }
        }
        /// <summary>
        /// gets/sets recurrence type i.e. MONTH, CUSTOM
        /// </summary>
        public ScheduledBatchRecurrenceType RecurrenceType
        {
            get { return m_eRecurrenceType; }
            set { m_eRecurrenceType = value; }
        }
        /// <summary>
        /// get/set reports
        /// </summary>
        public ArrayList Reports
        {
            get { return m_oReports; }
            set { m_oReports = value; }
        }
        /// <summary>
        /// get/set Machine list
        /// </summary>
        public List<Machine> Machines
        {
            get { return m_oMachines; }
            set { m_oMachines = value; }
        }
        /// <summary>
        /// gets start date
        /// </summary>
        public string StartDate
        {
            get { return m_sStartDate; }
            set { m_sStartDate = value; }
        }
        /// <summary>
        /// gets/sets the start time when to execute
        /// </summary>
        public string StartTime
        {
            get { return m_sStartTime; }
            set { m_sStartTime = value; }
        }
        /// <summary>
        /// gets/sets if the proccess is active or not
        /// </summary>
        public bool IsActive
        {
            get { return m_IsActive; }
            set { m_IsActive = value; }
        }

        public int NumDays
        {
            get { return m_iNumDays; }
            set { m_iNumDays = value; }
        }

        public string LastProcessed
        {
            get { return m_sLastProcessed; }
            set { m_sLastProcessed = value; }
        }

        public bool UseFromDate
        {
            get { return m_UseFromDate; }
            set { m_UseFromDate = value; }
        }

        public int FromDateIncrement
        {
            get { return m_iFromDateIncrement; }
            set { m_iFromDateIncrement = value; }
        }

        public bool UseToDate
        {
            get { return m_UseToDate; }
            set { m_UseToDate = value; }
        }

        public int ToDateIncrement
        {
            get { return m_iToDateIncrement; }
            set { m_iToDateIncrement = value; }
        }

        public bool ReleaseChildSchedules
        {
            get { return m_ReleaseChildSchedules; }
            set { m_ReleaseChildSchedules = value; }
        }

        public bool IncludeSaturdays
        {
            get { return m_bIncludeSaturdays; }
            set { m_bIncludeSaturdays = value; }
        }

        public bool IncludeSundays
        {
            get { return m_bIncludeSundays; }
            set { m_bIncludeSundays = value; }
        }

        /// <summary>
        /// The setter replaces the whole dictionary and accepts null; the initial instance is
        /// empty.
        /// </summary>
        public Dictionary<int, ScheduledBatchChildScheduleInfo> ChildPaperwork
        {
            get { return m_oChildPaperwork; }
            set { m_oChildPaperwork = value; }
        }

        public string PaperworkDirectory
        {
            get { return m_sPaperworkDirectory; }
            set { m_sPaperworkDirectory = value; }
        }

        public string PaperworkFileName
        {
            get { return m_sPaperworkFileName; }
            set { m_sPaperworkFileName = value; }
        }

        public string PaperworkEmailList
        {
            get { return m_sPaperworkEmailList; }
            set { m_sPaperworkEmailList = value; }
        }
    }
}
