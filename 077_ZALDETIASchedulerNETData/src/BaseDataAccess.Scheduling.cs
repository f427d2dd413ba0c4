// The scheduler's own queries of BaseDataAccess (used by 183's binning module, 201's Kval machine integration, 218's
// work order screens). The tables and columns are the ones the scheduler parts' own SQL names (AssemblySequence,
// AssemblySequence_History, AssemblyToMasterSchedule, AssemblyToWorkcenter, Batch, Machines, WorkOrders), with a stored
// procedure for the inventory; every value goes in as a parameter. They are virtual: a host (or a test) can answer them
// from its own data.
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The FENMERO database's connection string of the configuration.</summary>
        public string FENMEROConnectionString
        {
            get { return SchedulerConfiguration.FENMEROConnectionString; }
        }

        /// <summary>The scheduler database's (Calnovio's) connection string of the configuration.</summary>
        public string CalnovioConnectionString
        {
            get { return SchedulerConfiguration.SchedulerConnectionString; }
        }

        public string CenterpointConnectionString
        {
            get { return SchedulerConfiguration.CenterpointConnectionString; }
        }

        public string InventoryConnectionString
        {
            get { return SchedulerConfiguration.InventoryConnectionString; }
        }

        /// <summary>An open connection to the scheduler database of the configuration; the caller closes it.</summary>
        public SqlConnection GetSchedulerConn()
        {
            SqlConnection connection = new SqlConnection(SchedulerConfiguration.SchedulerConnectionString);
            connection.Open();
            return connection;
        }

        /// <summary>Puts the assembly sequences (AssemblySequence items) into a bin on a cart.</summary>
        public virtual void UpdateAssemblyViewItemPMS(ArrayList items, string bin, string cart)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                foreach (AssemblySequence item in items)
                {
                    Execute(conn, "UPDATE AssemblySequence SET Bin = @Bin, Cart = @Cart WHERE AssemblySequenceID = @ID",
                        "@Bin", bin, "@Cart", cart, "@ID", item.AssemblySequenceID);
                    item.Bin = bin;
                    item.Cart = cart;
                }
            }
        }

        /// <summary>
        /// The assemblies of a batch that a machine works on (AssemblyBatch items, in batch order); with view items
        /// (AssemblySequence), only those.
        /// </summary>
        public virtual ArrayList GetAssemblyIDsForMachineAndBatch(string batchID, string machineID, ArrayList viewData, ViewTypes viewType)
        {
            ArrayList result = new ArrayList();
            ArrayList inView = new ArrayList();
            foreach (object item in viewData)
                if (item is AssemblySequence)
                    inView.Add(((AssemblySequence)item).AssemblySequenceID);
            DataTable table = new DataTable();
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand(
                "SELECT ATMS.AssemblySequenceID, S.AssemblyID, B.Name AS BatchNumber, ATMS.MasterScheduleID, ATMS.BatchOrder " +
                "FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) ON S.AssemblySequenceID = ATMS.AssemblySequenceID " +
                "INNER JOIN Batch B WITH(NOLOCK) ON B.BID = ATMS.BatchID " +
                "WHERE ATMS.BatchID = @BatchID AND EXISTS (SELECT 1 FROM AssemblyToWorkcenter AW INNER JOIN Machines M ON M.WorkcenterID = AW.WorkcenterID " +
                "WHERE AW.AssemblySequenceID = ATMS.AssemblySequenceID AND M.MachineID = @MachineID) ORDER BY ATMS.BatchOrder", conn))
            {
                cmd.Parameters.AddWithValue("@BatchID", batchID);
                cmd.Parameters.AddWithValue("@MachineID", machineID);
                new SqlDataAdapter(cmd).Fill(table);
            }
            foreach (DataRow row in table.Rows)
            {
                AssemblyBatch batch = new AssemblyBatch();
                batch.AssemblySequenceID = Get(row, "AssemblySequenceID", 0);
                batch.AssemblyID = Get(row, "AssemblyID", 0);
                batch.BatchNumber = Get(row, "BatchNumber", string.Empty);
                batch.MasterScheduleID = Get(row, "MasterScheduleID", 0);
                batch.BatchOrder = Get(row, "BatchOrder", 0);
                if (inView.Count == 0 || inView.Contains(batch.AssemblySequenceID))
                    result.Add(batch);
            }
            return result;
        }

        /// <summary>The work order an assembly sequence belongs to.</summary>
        public virtual string GetWorkOrderIDForAssemblySequence(string assemblySequenceID)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("SELECT WorkOrderID FROM AssemblySequence WITH(NOLOCK) WHERE AssemblySequenceID = @ID", conn))
            {
                cmd.Parameters.AddWithValue("@ID", assemblySequenceID);
                return Convert.ToString(cmd.ExecuteScalar());
            }
        }

        /// <summary>Marks a work order as a rush (or not); with propagate, its assembly sequences too.</summary>
        public virtual void RushWorkOrder(string workOrderID, bool rush, bool propagate)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                Execute(conn, "UPDATE WorkOrders SET Rush = @Rush WHERE WorkOrderID = @ID", "@Rush", rush, "@ID", workOrderID);
                if (propagate)
                    Execute(conn, "UPDATE AssemblySequence SET Rush = @Rush WHERE WorkOrderID = @ID", "@Rush", rush, "@ID", workOrderID);
            }
        }

        /// <summary>Writes an entry of an assembly sequence's history, by the signed-in user.</summary>
        public virtual void AddAssemblySequenceHistory(string assemblySequenceID, string title, string message)
        {
            using (SqlConnection conn = GetSchedulerConn())
                Execute(conn, "INSERT INTO AssemblySequence_History (AssemblySequenceID, DateEntered, Title, Message, UserID) VALUES (@ID, GETDATE(), @Title, @Message, @UserID)",
                    "@ID", assemblySequenceID, "@Title", title, "@Message", message, "@UserID", User == null ? null : (object)User.UserID);
        }

        /// <summary>
        /// Allocates (or, when the parts are reused, keeps) the inventory of the parts of an assembly sequence (an
        /// InventoryContainer list as XML), through the inventory procedure.
        /// </summary>
        public virtual void AllocateInventory(string assemblySequenceID, string partsXml, AssemblyStatus status, bool reusePart, string userID)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("AllocateInventory", conn))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@AssemblySequenceID", assemblySequenceID);
                cmd.Parameters.AddWithValue("@PartsXml", partsXml);
                cmd.Parameters.AddWithValue("@Status", (int)status);
                cmd.Parameters.AddWithValue("@ReusePart", reusePart);
                cmd.Parameters.AddWithValue("@UserID", userID);
                cmd.ExecuteNonQuery();
            }
        }
    }
}
