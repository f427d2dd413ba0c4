// The shipping screens' queries of BaseDataAccess: missing from the first commit; written from their callers (104's
// back order reason form, its remove-work-orders and shipment-complete forms, the trailer lists), on the tables and
// columns they read (a truck's columns are its properties).
// Virtual: a host (or a test) can answer them from its own data.
using System.Data;
using System.Data.SqlClient;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        /// <summary>The reasons a work order can go on back order: table BackOrderReasons (BackOrderReasonID, Reason).</summary>
        public virtual DataSet LoadAllBackOrderReasons()
        {
            DataSet result = new DataSet();
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("SELECT BackOrderReasonID, Reason FROM BackOrderReasons ORDER BY Reason", conn))
            {
                new SqlDataAdapter(cmd).Fill(result, "BackOrderReasons");
            }
            return result;
        }

        /// <summary>The trucks (trailers) not deleted, of a branch; an empty branch gives every branch's.</summary>
        public virtual TruckList GetAllTrucks(string branchID)
        {
            TruckList trucks = new TruckList();
            DataTable table = Query("SELECT T.ID, T.Name, T.VinNumber, T.PlateNumber, T.Size, T.Type, T.Capacity, T.AreaCapacity, T.BranchID, B.Name AS BranchName " +
                "FROM dbo.Trucks T LEFT OUTER JOIN dbo.Branches B ON B.BranchID = T.BranchID " +
                "WHERE T.IsDeleted = 0 AND (@BranchID = '' OR CAST(T.BranchID AS VARCHAR(20)) = @BranchID) ORDER BY T.Name", "@BranchID", branchID ?? string.Empty);
            foreach (DataRow row in table.Rows)
            {
                trucks.Add(new Truck
                {
                    ID = Get(row, "ID", 0), Name = Get(row, "Name", string.Empty), VinNumber = Get(row, "VinNumber", string.Empty),
                    PlateNumber = Get(row, "PlateNumber", string.Empty), Size = Get(row, "Size", string.Empty), Type = Get(row, "Type", string.Empty),
                    Capacity = Get(row, "Capacity", 0.0), AreaCapacity = Get(row, "AreaCapacity", 0m), BranchID = Get(row, "BranchID", 0),
                    BranchName = Get(row, "BranchName", string.Empty)
                });
            }
            return trucks;
        }
    }
}
