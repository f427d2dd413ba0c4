/*
 * Groups work centers under a labor pool ID and name, carrying a DataSet and two view-name
 * constants. A new pool has ID 0, no work centers and an empty DataSet.
 */
using System.Collections.Generic;
using System.Data;

namespace ZALDETIA.CommonLibrary.Scheduling
{
	public class LaborPool
    {
        public const string LABOR_POOL_CAPACITY_VIEW_NAME = "Labor Pool Capacity View";
        public const string SALES_ORDER_CAPACITY_VIEW_NAME = "Sales Order Capacity View";

		public List<WorkCenter> WorkCenters;

		public LaborPool()
		{
			WorkCenters = new List<WorkCenter>();
			this.LaborPoolID = 0;
			this.Data = new DataSet();
		}

		public int LaborPoolID { get; set; }
		public string Name { get; set; }

		public override string ToString()
		{
			return this.Name;
		}

		public DataSet Data {get;set;}
	}
}
