/*
 * Reads an item's cost from the itemmaster table on SQL Server, so Initialize must store the
 * connection string before LookupPrice runs.
 */
using System.Data.SqlClient;

namespace WeltaRia
{
	public class CostDataAccess :ACostDataAccess
	{

		private string sItemMasterConnectionString;
		public CostDataAccess()
		{
		}

		public override void Initialize(string ItemMasterConnectionString)
		{
			sItemMasterConnectionString = ItemMasterConnectionString;

		}

		public override float LookupPrice(string ItemCode)
		{
			float cost = (float)0;
			SqlConnection conn = new SqlConnection(sItemMasterConnectionString);
			conn.Open();
			string qryString = "select cost from itemmaster where code = @code";
			SqlCommand qry = new SqlCommand(qryString, conn);
			// A null item code is sent as an empty string.
			qry.Parameters.AddWithValue("@code", (object)ItemCode ?? string.Empty);
			SqlDataReader rdr = qry.ExecuteReader();
			// Only the first matching row is used, and with no match the cost stays 0.
			if (rdr.Read())
			{
				cost = System.Convert.ToSingle(rdr[0]);
			}
			rdr.Close();
			conn.Close();
			return cost;
			
		}
	}
}
