using System.Data.Common;
using ZALDETIA.AutoloaderLib.Versioning;
using System.Data;
using System;
using System.Data.SqlServerCe;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.AutoloaderLib.SharedCenterPoint
{
	/// <summary>
	/// This class is used for doing oprations on the local CenterPoint Database
	/// executed from the autoloader.
	/// </summary>
	public class LocalCPDatabaseShared
	{
		#region Public methods

		/// <summary>
		/// This method replaces the contents of the PKVendors table with the given list.
		/// </summary>
		public static bool AddPKVendors(PKVendorList list, DbConnection pplusConn)
		{
			DataProviderType dpType = DBFactory.GetDataProviderTypeFromConnection(pplusConn);

			// All existing rows are removed before the insert, so the table holds exactly the
			// given list; both run on the caller's connection with no transaction here.
			DbCommand cmd = DBFactory.GetCommand(dpType, "delete from PKVendors", pplusConn);
			cmd.ExecuteNonQuery();

			// WHERE 1=0 loads only the schema, giving an empty table with key information to add
			// rows to.
			string sql = "SELECT * FROM PKVendors WHERE 1=0";
			cmd = DBFactory.GetCommand(dpType, sql, pplusConn);

			using (DbDataAdapter da = DBFactory.GetDataAdapter(dpType, cmd))
			{
				DataSet ds = new DataSet();
				// Builds the insert command the adapter uses in Update; without it Update has no
				// command for the new rows.
				DBFactory.BuildCommand(dpType, da);
				da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
				da.Fill(ds, "PKVendors");

				for (int i = 0; i < list.Count; i++)
				{
					DataRow dr = ds.Tables[0].NewRow();
					PKVendor pkv = list[i];
					dr["ID"] = pkv.ID;
					dr["BackendName"] = pkv.BackendName;
					// VendorStatus is stored as a 16-bit integer and UsesClientDatabase as 1 or 0.
					dr["VendorStatus"] = Convert.ToInt16(pkv.VendorStatus);
					dr["UsesClientDatabase"] = pkv.UsesClientDatabase ? 1 : 0;
					ds.Tables[0].Rows.Add(dr);
				}

				da.Update(ds, "PKVendors");
			}

			return true;
		}

		#endregion Public methods
	}
}
