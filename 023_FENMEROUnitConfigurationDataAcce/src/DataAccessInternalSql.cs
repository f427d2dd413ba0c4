/*
 * Runs three stored procedures that write unit configuration data on a connection and transaction
 * supplied by the caller, and leaves commit or rollback to that caller. All methods are static,
 * and the instance constructor does nothing.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace FENMERO.UnitConfigurationDataAccess
{
	/// <summary>
	/// This class is used to help force situations such as Transactions in certain scopes
	/// </summary>
	internal class DataAccessInternalSql
	{
		public DataAccessInternalSql()
		{
		}

		#region Constants

		/// <summary>
		/// The value is in seconds, as SqlCommand.CommandTimeout expects. Only the history update
		/// uses it, while the other two methods take the caller's timeout.
		/// </summary>
		private const int DefaultTimeout = 1800; // thirty minutes.

		#endregion

		internal static void AddAttributeHistoryXmlToUnitConfigHash(string hashCode, int checkDigit, byte[] data, SqlConnection conn, SqlTransaction trans)
		{
			// A null array sends no command at all, but an empty array is still written.
			if(data != null)
			{
				using(SqlCommand cmd = new SqlCommand("UpdateAttributeHistoryXMLHash", conn, trans) { CommandTimeout = DefaultTimeout, CommandType = CommandType.StoredProcedure })
				{
					cmd.Parameters.AddWithValue("@HashCode", hashCode);
					cmd.Parameters.AddWithValue("@checksum", checkDigit);
					cmd.Parameters.AddWithValue("@UnitConfigurationHistory", data);
					cmd.ExecuteNonQuery();
				}
			}
		}

		internal static void UpdateUnitConfigHashDate(string hashCode, int checkDigit, SqlConnection pplusConn, int commandTimeOut, SqlTransaction trans)
		{
			using(SqlCommand cmd = new SqlCommand("UpdateUnitConfigHashDate", pplusConn, trans))
			{
				cmd.CommandType = CommandType.StoredProcedure;
				cmd.CommandTimeout = commandTimeOut;
				cmd.Parameters.AddWithValue("@CheckSum", checkDigit);
				cmd.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });
				cmd.ExecuteNonQuery();
			}
		}

		internal static void AddUnitConfigHash(string hashCode, int checkDigit, byte[] unitConfiguration, byte[] historyData, SqlConnection pplusConn,
			int commandTimeOut, string oldHashCode, int oldCheckSum, SqlTransaction trans)
		{
			using(SqlCommand cmd = new SqlCommand("InsertUnitConfigurationHash", pplusConn, trans) { CommandTimeout = commandTimeOut, CommandType = CommandType.StoredProcedure })
			{
				cmd.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });
				cmd.Parameters.AddWithValue("@checksum", checkDigit);

				// Send both binary data parameters for the save instead of empty byte strings for the optional field.
				// Add the XML.
				cmd.Parameters.Add("@UnitConfiguration", SqlDbType.VarBinary);
				// The cast to object is needed because byte[] and DBNull share no common type for
				// the ?? operator. A null array reaches the procedure as SQL NULL.
				cmd.Parameters["@UnitConfiguration"].Value = unitConfiguration ?? (object) DBNull.Value;

				// Add the Xml for the Config as well.
				cmd.Parameters.Add("@UnitConfigurationHistory", SqlDbType.VarBinary);
				cmd.Parameters["@UnitConfigurationHistory"].Value = historyData ?? (object) DBNull.Value;

				// A missing old hash is sent as an empty string rather than NULL, unlike the
				// binary parameters above.
				cmd.Parameters.Add(new SqlParameter("@OldHashCode", oldHashCode ?? string.Empty) { SqlDbType = SqlDbType.Char });
				cmd.Parameters.AddWithValue("@OldCheckSum", oldCheckSum);

				cmd.ExecuteNonQuery();
			}
		}
	}

}
