using System.Collections.Concurrent;
using System.Data;
using System.Data.SqlClient;

namespace WeltaRia
{
	/// <summary>
	/// Whether a Centerpoint database is internationalized: its text columns are Unicode (nvarchar), so
	/// text parameters and literals must be too. Worked out once per connection string.
	/// </summary>
	public static class DetermineI18NStatus
	{
		private static readonly ConcurrentDictionary<string, bool> s_status = new ConcurrentDictionary<string, bool>();

		public static bool I18NEnabled(string connectionString)
		{
			return s_status.GetOrAdd(connectionString, cs =>
			{
				using (SqlConnection conn = new SqlConnection(cs))
				using (SqlCommand cmd = new SqlCommand("SELECT DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Table AND COLUMN_NAME = @Column", conn))
				{
					cmd.Parameters.AddWithValue("@Table", "Clients");
					cmd.Parameters.AddWithValue("@Column", "ClientName");
					conn.Open();
					return string.Equals(cmd.ExecuteScalar() as string, "nvarchar", System.StringComparison.OrdinalIgnoreCase);
				}
			});
		}

		public static SqlDbType GetVarCharType(string connectionString)
		{
			return I18NEnabled(connectionString) ? SqlDbType.NVarChar : SqlDbType.VarChar;
		}

		/// <summary>"N" before a string literal on an internationalized database, else nothing.</summary>
		public static string GetStringLiteralPrefix(string connectionString)
		{
			return I18NEnabled(connectionString) ? "N" : string.Empty;
		}
	}
}
