/*
 * Holds a work center's staffing, hours, daily units and operation details, plus a list of
 * schedule IDs.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	public class WorkCenter
	{
		/// <summary>
		/// Numeric fields start at zero, and the schedule list and instruction text start empty.
		/// Name and Description are left null, so ToString can return null.
		/// </summary>
		public WorkCenter()
		{
			this.NumberOfEmployees = 0;
			this.HoursPerEmployee = 0;
			this.UnitsPerDay = 0;
			this.AdditionalHours = 0;
            this.Schedules = new List<int>();
            this.OperationAssemblyInstruction = string.Empty;
            this.TotalOperationHours = 0;
		}

		public int WorkCenterID { get; set; }

		public string Name { get; set; }

        public int NumberOfEmployees { get; set; }

        public double HoursPerEmployee { get; set; }

        public int UnitsPerDay { get; set; }

        public double AdditionalHours { get; set; }

        public double TotalLabor { get; set; }

		public override string ToString()
		{
			return this.Name;
		}

        public string Description { get; set; }

        public List<int> Schedules { get; set; }

        public string OperationAssemblyInstruction { get; set; }

        public double TotalOperationHours { get; set; }
	}
}
