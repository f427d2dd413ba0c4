// The schedule screens' queries of BaseDataAccess: missing from the first commit; written from their callers (135's
// completion date change), on the tables and columns the scheduler's tracking SQL (109) names: WorkOrders
// (PlanShipDate, DateCompleted), AssembliesToMasterSchedules (StartDate), AssemblyInstances. Virtual: a host (or a
// test) can answer them from its own data.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        private DataTable SchedulerQuery(string sql, params object[] nameValues)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand(sql, conn))
            {
                for (int i = 0; i < nameValues.Length; i += 2)
                    cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
                DataTable table = new DataTable();
                new SqlDataAdapter(cmd).Fill(table);
                return table;
            }
        }

        /// <summary>A work order's number and dates (plan ship, completed); an empty work order when there is none.</summary>
        public virtual WorkOrder GetWorkOrderByWorkOrderID(string workOrderID)
        {
            WorkOrder workOrder = new WorkOrder();
            DataTable table = SchedulerQuery("SELECT WorkOrderNumber, PlanShipDate, DateCompleted FROM WorkOrders WITH(NOLOCK) WHERE CAST(WorkOrderID AS VARCHAR(50)) = @ID",
                "@ID", workOrderID);
            if (table.Rows.Count > 0)
            {
                workOrder.WorkOrderNumber = Get(table.Rows[0], "WorkOrderNumber", string.Empty);
                workOrder.PlanShipDate = Get(table.Rows[0], "PlanShipDate", DateTime.MinValue);
                workOrder.CompletedDate = Get(table.Rows[0], "DateCompleted", DateTime.MinValue);
            }
            return workOrder;
        }

        /// <summary>The start dates of a work order's assemblies on every schedule.</summary>
        public virtual List<DateTime> GetAssemblyStartDatesByWorkOrderID(string workOrderID)
        {
            List<DateTime> dates = new List<DateTime>();
            DataTable table = SchedulerQuery("SELECT ATMS.StartDate FROM AssembliesToMasterSchedules ATMS WITH(NOLOCK) " +
                "INNER JOIN AssemblyInstances AI WITH(NOLOCK) ON AI.AssemblyInstanceID = ATMS.AssemblyInstanceID " +
                "WHERE CAST(AI.WorkOrderID AS VARCHAR(50)) = @ID ORDER BY ATMS.StartDate", "@ID", workOrderID);
            foreach (DataRow row in table.Rows)
                dates.Add(Get(row, "StartDate", DateTime.MinValue));
            return dates;
        }

        /// <summary>
        /// The work order's first assembly on a schedule: its start date and assembly; the start date it has before a
        /// change is the one stored. Nothing is set when the work order has no assembly there.
        /// </summary>
        public virtual void GetWorkOrderToScheduleStartInfo(string workOrderID, int scheduleID, ref DateTime assemblyStartDate,
            ref string scheduleAssemblyID, ref DateTime originalStartDate)
        {
            DataTable table = SchedulerQuery("SELECT TOP 1 ATMS.AssemblyInstanceID, ATMS.StartDate FROM AssembliesToMasterSchedules ATMS WITH(NOLOCK) " +
                "INNER JOIN AssemblyInstances AI WITH(NOLOCK) ON AI.AssemblyInstanceID = ATMS.AssemblyInstanceID " +
                "WHERE CAST(AI.WorkOrderID AS VARCHAR(50)) = @ID AND ATMS.MasterScheduleID = @ScheduleID ORDER BY ATMS.StartDate",
                "@ID", workOrderID, "@ScheduleID", scheduleID);
            if (table.Rows.Count > 0)
            {
                scheduleAssemblyID = Convert.ToString(table.Rows[0]["AssemblyInstanceID"]);
                assemblyStartDate = Get(table.Rows[0], "StartDate", DateTime.MinValue);
                originalStartDate = assemblyStartDate;
            }
        }
    }
}
