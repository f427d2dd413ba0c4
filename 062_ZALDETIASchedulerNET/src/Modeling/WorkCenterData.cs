/*
 * Plain data holders for a scheduling model: a master schedule owns a list of work centers, each
 * work center carries capacity figures and three lists of assembly sequences, and departments are
 * built on demand by grouping work centers on their Department string. Constructors create every
 * owned list up front, so collections start empty rather than null unless a setter replaces them.
 * WorkCenterDataList adds the grouping and counting, and WorkCenterData sorts by department, so
 * sorting a list brings centers of one department next to each other.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
namespace ZALDETIA.SchedulerNET.Modeling
{
	/// <summary>
	/// Sort order comes only from Department; two centers in the same department compare equal
	/// whatever their ID or name.
	/// </summary>
	public class WorkCenterData :IComparable<WorkCenterData>
	{
		public WorkCenterData ()
		{
			// All three lists start empty here so callers can add to them without a null check;
			// the setters can still replace them with null.
			alScheduledAssemblies = new List<AssemblySeqData>();
			alSelectedAssemblies = new List<AssemblySeqData>();
			alWIPAssemblies = new List<AssemblySeqData>();
		}
		private int		iID;
		public int ID
		{
			get{return iID;}
			set{iID = value;}
		}
		private string	sWorkCenterCapacityLabel;
		public string WorkCenterCapacityLabel
		{
			get{return sWorkCenterCapacityLabel;}
			set{sWorkCenterCapacityLabel = value;}
		}
		private List<AssemblySeqData> alScheduledAssemblies;
		public List<AssemblySeqData> ScheduledAssemblies
		{
			get{return alScheduledAssemblies;}
			set{alScheduledAssemblies=value;}
		}

		private List<AssemblySeqData> alSelectedAssemblies;
		public List<AssemblySeqData> SelectedAssemblies
		{
			get{return alSelectedAssemblies;}
			set{alSelectedAssemblies=value;}
		}

		private List<AssemblySeqData> alWIPAssemblies;
		public List<AssemblySeqData> WIPAssemblies
		{
			get{return alWIPAssemblies;}
			set{alWIPAssemblies=value;}
		}
	
		/// <summary>
		/// The four capacity values are stored exactly as assigned; nothing in this class sums them
		/// or checks one against another.
		/// </summary>
		private double	fMaxCapacity;
		public double MaxCapacity
		{
			get{return fMaxCapacity;}
			set{fMaxCapacity = value;}
		}

		private double fSelectedCapacity;
		public double SelectedCapacity
		{
			get{return fSelectedCapacity;}
			set{fSelectedCapacity = value;}
		}

		private double fWIPCapacity;
		
		public double WIPCapacity
		{
			get{return fWIPCapacity;}
			set{fWIPCapacity = value;}
		}

		private double fScheduledCapacity;
		
		public double ScheduledCapacity
		{
			get{return fScheduledCapacity;}
			set{fScheduledCapacity = value;}
		}

		private string sDepartment;
		public string Department
		{
			get{return sDepartment;}
			set{sDepartment = value;}
		}
		private string	sWorkCenterName;
		public string WorkCenterName
		{
			get{return sWorkCenterName;}
			set{sWorkCenterName = value;}
		}
		private string	sWorkCenterDescription;
		public string WorkCenterDescription
		{
			get{return sWorkCenterDescription;}
			set{sWorkCenterDescription = value;}
		}

		#region IComparable<WorkCenterData> Members

		public int CompareTo(WorkCenterData obj)
		{
			if(obj == null) return 0;
			WorkCenterData objData = obj as WorkCenterData;
			// string.Compare is culture-sensitive and orders a null Department before any text,
			// for example null before "Assembly" before "Paint".
			return string.Compare(Department,objData.Department);
		}

		#endregion
	}

	public class WorkCenterDataList : List<WorkCenterData>
	{
		/// <summary>
		/// Returns a list of departments with Work Centers fallen under each department
		/// </summary>
		/// <returns>List of DepartmentData</returns>
		public List<DepartmentData>	GetDepartmentList()
		{
			// departmentNameList mirrors the names already in departmentList, so its Contains test
			// decides between starting a new group and appending to an existing one.
			List<DepartmentData> departmentList = new List<DepartmentData>();
			List<string>	departmentNameList = new List<string>();

			// Example: centers in departments A, B, A give two groups in order of first
			// appearance, A holding the first and third centers and B the second; an empty list
			// yields an empty result.
			foreach(WorkCenterData objData in this)
			{
				if(departmentNameList.Contains(objData.Department) == false)
				{
					DepartmentData deptData = new DepartmentData();
					deptData.WorkCenters.Add(objData);
					deptData.Name = objData.Department;
					departmentList.Add(deptData);
					departmentNameList.Add(objData.Department);
				}
				else
				{
					// Names in departmentList are unique, so only one group matches; == also
					// matches a null Department to the group created for it.
					foreach(DepartmentData deptData in departmentList)
					{
						if(deptData.Name == objData.Department)
						{
							deptData.WorkCenters.Add(objData);
						}
					}
				}
			}
			return departmentList;
		}
		/// <summary>
		/// Return the number of distinct department value in this WorkCenterDataList.
		/// </summary>
		/// <returns>int</returns>
		public int DepartmentCount()
		{
			// Counts distinct Department strings the same way GetDepartmentList forms groups, so
			// the result equals that list's Count; null counts as one value.
			List<string> deptNameSet = new List<string>();

			foreach(WorkCenterData objData in this)
			{
				if(!deptNameSet.Contains(objData.Department))
				{
					deptNameSet.Add(objData.Department);
				}
			}

			return deptNameSet.Count;
		}
	}

	public class DepartmentData
	{
		public DepartmentData()
		{
			alWorkCenters = new WorkCenterDataList();
		}

		private string	sName;
		public string Name
		{
			get{return sName;}
			set{sName = value;}
		}

		private WorkCenterDataList alWorkCenters;
		public WorkCenterDataList WorkCenters
		{
			get{return alWorkCenters;}
			set{alWorkCenters=value;}
		}
	}

	public class MasterScheduleData
	{
		public MasterScheduleData()
		{
			// The work center list starts empty so a new schedule can be filled with Add straight
			// away.
			alWorkCenterDataList = new WorkCenterDataList();
		}
		private string sName;
		public string Name
		{
			get{return sName;}
			set{sName = value;}
		}

		private DateTime dtStartDate;
		public DateTime StartDate
		{
			get { return dtStartDate; }
			set{dtStartDate = value;}
		}

		private ShiftInstanceData oShiftInstanceData;
		public ShiftInstanceData ShiftInstanceData
		{
			get{return oShiftInstanceData;}
			set{oShiftInstanceData = value;}
		}
		
		private string iScheduleID;
		public string ScheduleID
		{
			get{return iScheduleID;}
			set{iScheduleID = value;}
		}
		
		private int iLeadTime;
		public int LeadTime
		{
			get{return iLeadTime;}
			set{iLeadTime = value;}
		}

		private WorkCenterDataList alWorkCenterDataList;
		public WorkCenterDataList WorkCenterDataList
		{
			get{return alWorkCenterDataList;}
			set{alWorkCenterDataList = value;}
		}
	}

	public class ShiftInstanceData
	{
		/// <summary>
		/// String conversion of a shift yields its Name alone.
		/// </summary>
		public override string ToString()
		{
			return sName;
		}

		private string iShiftID;
		public string ShiftID
		{
			get{return iShiftID;}
			set{iShiftID = value;}
		}

		private string iShiftInstanceID;
		public string ShiftInstanceID
		{
			get{return iShiftInstanceID;}
			set{iShiftInstanceID = value;}
		}
		
		private double fDuration;
		public double Duration
		{
			get{return fDuration;}
			set{fDuration = value;}
		}

		private string sName;
		public string Name
		{
			get{return sName;}
			set{sName=value;}
		}
	}

	public class AssemblySeqData
	{
		public AssemblySeqData()
		{
		}

		private string iID;
		public string ID
		{
			get{return iID;}
			set{iID = value;}
		}

		/// <summary>
		/// WorkCenterID is an int, the same type as WorkCenterData.ID.
		/// </summary>
		private int iWorkCenterID;
		public int WorkCenterID
		{
			get{return iWorkCenterID;}
			set{iWorkCenterID = value;}
		}
	}
}
