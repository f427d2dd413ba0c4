/*
 * Local-database access for order types, tax codes and client order-integration settings, as one
 * part of the partial data-access class. Each public save or add method without a connection takes
 * the shared lock object, opens a connection, calls the overload that takes a connection, and
 * closes the connection again. The tax-code writers read the existing keys of the target table
 * into a sorted list first. Each incoming item then becomes an UPDATE, INSERT or DELETE, sent
 * through reused positional '?' parameters. The readers build SQL text from the provider type,
 * using the factory helpers for date and GUID syntax.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Data;
using System.Data.Common;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		#region Order Type
		/// <summary>
		/// Replaces the whole OrderTypes table with the given list, using the caller's connection.
		/// All existing rows are deleted first, so the table ends up holding exactly the list's
		/// rows, and an empty list leaves it empty. Returns true whenever no exception is thrown.
		/// </summary>
		public bool SaveOrderTypes(OrderTypeList alOrderTypes, DbConnection Connection)
		{
			// Runs before the adapter is built, so rows added below never collide with old rows
			// that share an ID.
			string strSql = "Delete from OrderTypes";
			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, Connection);
			cmd.ExecuteNonQuery();


			// The always-false filter returns no rows but still gives the adapter the table's
			// columns and key, so Fill creates an empty table with the right schema.
			strSql = "Select * from OrderTypes where 1=0";
			cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, Connection);
			cmd.CommandType = CommandType.Text;
			DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd);
			try
			{
				DataSet ds = new DataSet();
				// Lets the factory build the adapter's insert command; without it, the Update call
				// below would have no command for the new rows.
				DBFactory.BuildCommand(m_eCenterpointDBType, da);
				// AddWithKey brings in the primary key along with the columns, which the factory's
				// command building can rely on.
				da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
				da.Fill(ds, "OrderTypes");


				foreach (OrderType Order in alOrderTypes)
				{
					DataRow dr = ds.Tables[0].NewRow();
					dr["ID"] = Order.ID;
					dr["Name"] = Order.DisplayName;
					// The column is written only when the flag is true; a false flag leaves it
					// unset, so the column's default or NULL is stored.
					if (Order.IsDefault) dr["IsDefault"] = Order.IsDefault;
					dr["HardcodedType"] = Order.HardcodedType;
					// A null or empty setting leaves the column NULL rather than storing an empty
					// string, and GetOrderTypes then leaves the property at its default.
					if (!string.IsNullOrEmpty(Order.SecuritySetting)) dr["SecuritySetting"] = Order.SecuritySetting;
					ds.Tables[0].Rows.Add(dr);
				}

				// Every row added above is in the Added state, so this sends one INSERT per order
				// type.
				da.Update(ds, "OrderTypes");
			}
			finally
			{
				if (da != null)
					da.Dispose();
			}
			return true;
		}

		/// <summary>
		/// Thread-safe wrapper that runs the connection-taking overload under the shared lock. If
		/// that call throws, CloseDBConnection is skipped, because there is no try/finally here.
		/// </summary>
		public bool SaveOrderTypes(OrderTypeList alOrderTypes)
		{
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				DbConnection pplusConn = GetDBConnection();
				bool blResult = SaveOrderTypes(alOrderTypes, pplusConn);
				CloseDBConnection(pplusConn);
				return blResult;

			}//Ticket#2012051610000056 - Thread safe changes.
		}

		/// <summary>
		/// Reads every row of OrderTypes into a new list in reader order, on a connection the
		/// caller owns and closes. ID and Name are cast directly, so a NULL in either column throws
		/// an invalid cast. The other columns are read only when not NULL.
		/// </summary>
		private OrderTypeList GetOrderTypes(DbConnection pplusConn)
		{
			string strSql;
			OrderTypeList alOrderTypes = new OrderTypeList();

			strSql = "SELECT * FROM OrderTypes";
			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, pplusConn);
			cmd.CommandType = CommandType.Text;


			using (DbDataReader ordertypes = cmd.ExecuteReader())
			{
				while (ordertypes.Read())
				{
					OrderType Order = new OrderType();
					Order.ID = (int)ordertypes["ID"];
					Order.DisplayName = (string)ordertypes["Name"];
					if (ordertypes["IsDefault"] != DBNull.Value)
						Order.IsDefault = Convert.ToBoolean(ordertypes["IsDefault"]);
					if (ordertypes["HardcodedType"] != DBNull.Value)
						Order.HardcodedType = (OrderTypeHardcodedType)Convert.ToInt32(ordertypes["HardcodedType"]);
					if (ordertypes["SecuritySetting"] != DBNull.Value)
						Order.SecuritySetting = ordertypes["SecuritySetting"].ToString();
					alOrderTypes.Add(Order);
				}
			}

			return alOrderTypes;
		}

		/// <summary>
		/// Unlike the other wrappers, this one releases the connection by disposing it in a using
		/// block instead of calling CloseDBConnection.
		/// </summary>
		public OrderTypeList GetOrderTypes()
		{
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				using (DbConnection pplusConn = GetDBConnection())
				{
					return GetOrderTypes(pplusConn);
				}//end of using DataConnection.
			}//Ticket#2012051610000056 - Thread safe changes.
		}
		#endregion

		/// <summary>
		/// CheckDBForUserNameField()
		/// 
		/// Check to see if the database contains the various columns that are part of the encrypted methodology
		/// </summary>
		/// <returns>True if the database contains these fields. False if it does not.</returns>
		private bool CheckDBForUserNameField()
		{
			// For the SQLCE provider the encrypted columns are taken as present without querying.
			if (m_eCenterpointDBType == DataProviderType.SQLCE) //Always true for server case
			{
				return true;
			}
			string strSql;
			DbCommand pCommand;
			DbDataReader pDataReader = null;
			bool bRetVal = false;
			DbConnection pplusConn = GetDBConnection();

			// Select the username and password encrypted columns
			strSql = "SELECT UserNameEnc, UserPasswordEnc from users where 1=0";
			pCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSql, pplusConn);
			pCommand.CommandType = CommandType.Text;

			try
			{
				// Getting a reader without an exception is the whole test; the reader's rows are
				// never read.
				pDataReader = pCommand.ExecuteReader();
				// If we got to here, then the selection was successful and the columns exist.
				bRetVal = true;
			}
			catch
			{
				// Error.  Assume the columns do not exist
			}
			finally
			{
				// Errors while closing the reader are swallowed, so they cannot change a result
				// already decided.
				try
				{
					if (pDataReader != null) pDataReader.Close();
				}
				catch
				{
				}
			}

			CloseDBConnection(pplusConn);
			return bRetVal;
		}

		#region TaxCodeBilling

		/// <summary>
		/// Builds the billing tax codes for one client that can be used today. A code qualifies if
		/// it is linked to the client in TaxCodeClient2, is active and not deleted in TaxCode2, and
		/// has either a non-deleted group row or a non-deleted schedule row whose dates cover
		/// today. Each qualifying ID is loaded in full through GetTaxCodeBilling, given the
		/// client's display flag, and the list is sorted with TaxCodeBillingComparer before it is
		/// returned.
		/// </summary>
		public TaxCodeBillingList GetTaxCodeBillingList(Guid ClientID)
		{
			TaxCodeBillingList oTCFBList = new TaxCodeBillingList();
			// The date is fixed once, as a yyyy-MM-dd string, and used for both ends of the
			// schedule check, so both bounds compare against the same day.
			string strEffectiveDate = DateTime.Today.ToString("yyyy-MM-dd");
			TaxCodeBilling oTCFB;
			int iTaxCodeID;
			bool blDisplayTaxCode;

			DbConnection pplusConn = GetDBConnection();

			//Ticket#2013041610000103-->
			StringBuilder strSql = new StringBuilder("SELECT DISTINCT TaxCode2.TaxCodeID, TaxCodeClient2.DisplayTaxCode FROM ((TaxCode2 INNER JOIN TaxCodeClient2 ON TaxCodeClient2.TaxCodeID = TaxCode2.TaxCodeID)");
			// The group and schedule tables are left-joined, so a code with several group or
			// schedule rows comes back once per combination. DISTINCT in the select collapses
			// these duplicates to one row per code and display flag.
			strSql.Append(" LEFT OUTER JOIN TaxCodeGroup2 ON TaxCodeGroup2.TaxCodeID = TaxCode2.TaxCodeID) LEFT OUTER JOIN TaxCodeSchedule2 ON TaxCodeSchedule2.TaxCodeID = TaxCode2.TaxCodeID");
			strSql.Append(" WHERE TaxCodeClient2.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
			strSql.Append(" AND TaxCode2.Active = 1 AND TaxCode2.Deleted = 0");
			strSql.Append(" AND ((TaxCodeGroup2.TaxCodeID = TaxCode2.TaxCodeID AND TaxCodeGroup2.Deleted = 0 )");
			strSql.Append("OR (TaxCodeSchedule2.Deleted = 0 AND TaxCodeSchedule2.TaxCodeID = TaxCode2.TaxCodeID");
			// Both bounds are inclusive: a schedule that starts or ends today still counts.
			strSql.Append(" AND TaxCodeSchedule2.StartDate <= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, strEffectiveDate));
			strSql.Append(" AND TaxCodeSchedule2.EndDate >= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, strEffectiveDate) + "))");
			//<--Ticket#2013041610000103

			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql.ToString(), pplusConn);
			cmd.CommandType = CommandType.Text;
			DbDataReader oTaxCodeIDs = cmd.ExecuteReader();

			while (oTaxCodeIDs.Read())
			{
				iTaxCodeID = Convert.ToInt32(oTaxCodeIDs["TaxCodeID"]);
				// A NULL display flag counts as true, so codes linked without an explicit flag are
				// shown.
				if (oTaxCodeIDs["DisplayTaxCode"] == System.DBNull.Value)
				{
					blDisplayTaxCode = true;
				}
				else
				{
					blDisplayTaxCode = Convert.ToBoolean(oTaxCodeIDs["DisplayTaxCode"]);
				}
				// Each call opens its own connection and runs a separate query while this reader
				// is still open on the first connection.
				oTCFB = this.GetTaxCodeBilling(iTaxCodeID);
				if (oTCFB != null)
				{
					oTCFB.DisplayTaxCode = blDisplayTaxCode;
					oTCFBList.Add(oTCFB);
				}
			}
			oTaxCodeIDs.Close();
			CloseDBConnection(pplusConn);

			// Sorting happens only after both the reader and the connection are closed; the order
			// comes entirely from the comparer, not from the SQL.
			TaxCodeBillingComparer oTCFBComparer = new TaxCodeBillingComparer();
			oTCFBList.Sort(oTCFBComparer);
			return oTCFBList;
		}

		/// <summary>
		/// Loads one row of TaxCode2 by ID on its own connection. If no row matches, a new
		/// TaxCodeBilling with default values is returned rather than null. Each column apart from
		/// TaxCodeID is copied only when not NULL, leaving the default otherwise.
		/// </summary>
		public TaxCodeBilling GetTaxCodeBilling(Int32 iTaxCodeID)
		{
			string strSql;
			TaxCodeBilling oTCFB = new TaxCodeBilling();

			DbConnection pplusConn = GetDBConnection();

			strSql = "select TaxCode2.* from TaxCode2 where TaxCodeID = " + iTaxCodeID.ToString();

			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, pplusConn);
			cmd.CommandType = CommandType.Text;
			DbDataReader TaxCodeDR = cmd.ExecuteReader();
			if (TaxCodeDR.Read())
			{
				// The value goes through ToString and Int32.Parse, so any numeric column type that
				// prints as a whole number works here.
				oTCFB.TaxCodeID = Int32.Parse(TaxCodeDR["TaxCodeID"].ToString());
				if (TaxCodeDR["Deleted"] != System.DBNull.Value)
				{
					oTCFB.Deleted = Int32.Parse(TaxCodeDR["Deleted"].ToString());
				}
				if (TaxCodeDR["Description"] != DBNull.Value)
				{
					oTCFB.Description = TaxCodeDR["Description"].ToString();
				}
				if (TaxCodeDR["Type"] != DBNull.Value)
				{
					oTCFB.Type = TaxCodeDR["Type"].ToString();
				}
				if (TaxCodeDR["BasisCode"] != DBNull.Value)
				{
					oTCFB.BasisCode = TaxCodeDR["BasisCode"].ToString();
				}
				if (TaxCodeDR["Code"] != DBNull.Value)
				{
					oTCFB.Code = TaxCodeDR["Code"].ToString();
				}
				if (TaxCodeDR["GroupCode"] != DBNull.Value)
				{
					oTCFB.GroupCode = Convert.ToBoolean(TaxCodeDR["GroupCode"]);
				}
				if (TaxCodeDR["Active"] != DBNull.Value)
				{
					oTCFB.Active = Convert.ToBoolean(TaxCodeDR["Active"]);
				}
				if (TaxCodeDR["MustTax"] != DBNull.Value)
				{
					oTCFB.MustTax = Convert.ToBoolean(TaxCodeDR["MustTax"]);
				}
			}
			TaxCodeDR.Close();
			CloseDBConnection(pplusConn);
			return oTCFB;
		}

		/// <summary>
		/// Merges the given tax codes into TaxCode2 on the caller's connection. A code whose ID
		/// already exists is updated, or deleted when its Deleted value is 1. A new ID is inserted
		/// unless it is marked deleted, in which case it is skipped. An empty list returns true at
		/// once. The set of existing IDs is read once and never refreshed, so two list items with
		/// the same new ID would both be sent as inserts.
		/// </summary>
		public bool AddTaxCodeForBilling(TaxCodeBillingList oTCFB, DbConnection Connection)
		{
			if (oTCFB.Count < 1)
			{
				return true;
			}
			// Used only as a set of existing TaxCodeIDs; the values are always null, and the
			// capacity only presizes the list.
			SortedList<Int32, Object> oTaxCodeList = new SortedList<Int32, Object>(10000);
			string strSql;
			int iTaxCodeID;
			DbCommand cmdSql;
			DbCommand cmdExecute;
			DbParameter paramDescription;
			DbParameter paramType;
			DbParameter paramBasisCode;
			DbParameter paramCode;
			DbParameter paramGroupCode;
			DbParameter paramActive;
			DbParameter paramDeleted;
			DbParameter paramMustTax;
			DbParameter paramInt32_2;
			DbParameter paramInt32_3;

			strSql = "SELECT TaxCodeID FROM TaxCode2";
			using (DbCommand cmdGetOldTaxCode = DBFactory.GetCommand(m_eCenterpointDBType, strSql, Connection))
			{
				using (DbDataReader drGetOldTaxCode = cmdGetOldTaxCode.ExecuteReader())
				{
					while (drGetOldTaxCode.Read())
					{
						// Assigning through the indexer, rather than calling Add, keeps a repeated
						// ID from throwing.
						oTaxCodeList[Convert.ToInt32(drGetOldTaxCode[0])] = null;
					}
				} //using cmdGetOldTaxCode.ExecuteReader

				// One command serves both UPDATE and INSERT. The parameters are added in the order
				// Active, GroupCode, Code, BasisCode, Type, Deleted, Description, MustTax,
				// TaxCodeID, which matches the placeholder order of both statements below, since
				// '?' placeholders bind by position.
				using (cmdSql = DBFactory.GetCommand(m_eCenterpointDBType))
				{
					cmdSql.Connection = Connection;
					paramActive = DBFactory.GetParameter(m_eCenterpointDBType);
					paramActive.DbType = DbType.Int16;
					cmdSql.Parameters.Add(paramActive);
					paramGroupCode = DBFactory.GetParameter(m_eCenterpointDBType);
					paramGroupCode.DbType = DbType.Int32;
					cmdSql.Parameters.Add(paramGroupCode);
					paramCode = DBFactory.GetParameter(m_eCenterpointDBType);
					paramCode.DbType = DbType.String;
					cmdSql.Parameters.Add(paramCode);
					paramBasisCode = DBFactory.GetParameter(m_eCenterpointDBType);
					paramBasisCode.DbType = DbType.String;
					cmdSql.Parameters.Add(paramBasisCode);
					paramType = DBFactory.GetParameter(m_eCenterpointDBType);
					paramType.DbType = DbType.String;
					cmdSql.Parameters.Add(paramType);
					paramDeleted = DBFactory.GetParameter(m_eCenterpointDBType);
					paramDeleted.DbType = DbType.Int16;
					cmdSql.Parameters.Add(paramDeleted);
					paramDescription = DBFactory.GetParameter(m_eCenterpointDBType);
					paramDescription.DbType = DbType.String;
					cmdSql.Parameters.Add(paramDescription);
					paramMustTax = DBFactory.GetParameter(m_eCenterpointDBType);
					paramMustTax.DbType = DbType.Int16;
					cmdSql.Parameters.Add(paramMustTax);
					paramInt32_2 = DBFactory.GetParameter(m_eCenterpointDBType);
					paramInt32_2.DbType = DbType.Int32;
					cmdSql.Parameters.Add(paramInt32_2);
					paramInt32_3 = DBFactory.GetParameter(m_eCenterpointDBType);
					paramInt32_3.DbType = DbType.Int32;
					// This parameter goes on the first command, not on cmdSql. Once that command's
					// reader is disposed, it is reused for the single-ID DELETE.
					cmdGetOldTaxCode.Parameters.Add(paramInt32_3);
					cmdGetOldTaxCode.CommandText = "DELETE FROM TaxCode2 WHERE TaxCodeID = ?";


					foreach (TaxCodeBilling oTCFB1 in oTCFB)
					{
						iTaxCodeID = oTCFB1.TaxCodeID;
						bool blDeleteTaxCode = false;
						bool blCreateTaxCode = true;
						string strUpdateTaxCode = null;

						// Deleted is compared with 1 only, so any other value, including 0, counts
						// as live and is written back as it is.
						if (oTaxCodeList.ContainsKey(iTaxCodeID))
						{
							//This tax group exists in database so we just update
							if (oTCFB1.Deleted != 1)
							{
								strUpdateTaxCode = "UPDATE TaxCode2";
								strUpdateTaxCode = strUpdateTaxCode + " SET Active = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", GroupCode = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", Code = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", BasisCode = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", Type = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", Deleted = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", Description = ?";
								strUpdateTaxCode = strUpdateTaxCode + ", MustTax = ?"; //Ticket#2012092110000108
								// TaxCodeID comes last, in the WHERE clause, so it binds to the
								// ninth parameter, the same position it takes in the INSERT's
								// column list.
								strUpdateTaxCode = strUpdateTaxCode + " WHERE TaxCodeID = ?";
							}
							else
							{
								blDeleteTaxCode = true;
							}
						}
						else
						{
							//This row doesn't exist, we create it
							if (oTCFB1.Deleted != 1)
							{
								strUpdateTaxCode = "INSERT INTO TaxCode2";
								strUpdateTaxCode = strUpdateTaxCode + " (Active";
								strUpdateTaxCode = strUpdateTaxCode + ",GroupCode";
								strUpdateTaxCode = strUpdateTaxCode + ",Code";
								strUpdateTaxCode = strUpdateTaxCode + ",BasisCode";
								strUpdateTaxCode = strUpdateTaxCode + ",Type";
								strUpdateTaxCode = strUpdateTaxCode + ",Deleted";
								strUpdateTaxCode = strUpdateTaxCode + ",Description";
								strUpdateTaxCode = strUpdateTaxCode + ",MustTax"; //Ticket#2012092110000108
								strUpdateTaxCode = strUpdateTaxCode + ",TaxCodeID)";
								strUpdateTaxCode = strUpdateTaxCode + " VALUES (?,?,?,?,?,?,?,?,?)";
							}
							else
							{
								// A code that is both new and marked deleted is never written, so
								// the table gets no rows that are already deleted.
								blCreateTaxCode = false;
							}
						}
						// blCreateTaxCode is false only in the new-and-deleted case, so every
						// other item runs exactly one statement.
						if (blCreateTaxCode)
						{
							if (blDeleteTaxCode)
							{
								paramInt32_3.Value = iTaxCodeID;
								cmdExecute = cmdGetOldTaxCode;
							}
							else
							{
								cmdSql.CommandText = strUpdateTaxCode;
								paramInt32_2.Value = iTaxCodeID;
								paramDescription.Value = oTCFB1.Description;
								paramDeleted.Value = Convert.ToInt16(oTCFB1.Deleted);
								paramType.Value = oTCFB1.Type;
								paramBasisCode.Value = oTCFB1.BasisCode;
								paramCode.Value = oTCFB1.Code;
								// The booleans are converted to numbers to match the integer
								// parameter types; for example, GroupCode true is sent as 1 and
								// MustTax false as 0.
								paramGroupCode.Value = Convert.ToInt32(oTCFB1.GroupCode);
								paramActive.Value = Convert.ToInt16(oTCFB1.Active);
								paramMustTax.Value = Convert.ToInt16(oTCFB1.MustTax); //Ticket#2012092110000108
								cmdExecute = cmdSql;
							}
							cmdExecute.ExecuteNonQuery();
						}
					}//foreach (TaxCodeBilling oTCFB1 in oTCFB)
				} //using (cmdSql = DBFactory.GetCommand(m_eCenterpointDBType)) 
			} //using (DbCommand cmdGetOldTaxCode = DBFactory.GetCommand(m_eCenterpointDBType, strSql, Connection))
			return true;
		}//AddTaxCodeForBilling

		/// <summary>
		/// Returns true at once for an empty list, without taking the lock or opening a connection.
		/// </summary>
		public bool AddTaxCodeForBilling(TaxCodeBillingList oTCFB)
		{
			if (oTCFB.Count < 1)
			{
				return true;
			}
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				DbConnection pplusConn = GetDBConnection();


				bool blResult = AddTaxCodeForBilling(oTCFB, pplusConn);

				CloseDBConnection(pplusConn);

				return blResult;
			}//Ticket#2012051610000056 - Thread safe changes.
		}

		/// <summary>
		/// Removes every row of TaxCode2 on the caller's connection, with no filter.
		/// </summary>
		private void DeleteTaxCodeForBilling(DbConnection pplusConn)
		{
			string strsql = "delete from TaxCode2";
			DbCommand cmdExecDelete = DBFactory.GetCommand(m_eCenterpointDBType, strsql, pplusConn);
			cmdExecDelete.ExecuteNonQuery();
		}
		#endregion

		#region TaxCodeClient
		/// <summary>
		/// Merges client links for tax codes into TaxCodeClient2 on the caller's connection, keyed
		/// by the tax code and client pair of each item. An existing pair is deleted when the item
		/// is marked deleted and otherwise has its display flag updated. A new pair is inserted
		/// only when not marked deleted. Returns true when no exception is thrown.
		/// </summary>
		public bool AddTaxCodeForBillingList(GuidIntList oGILTaxCode, Guid ClientID, DbConnection Connection)
		{
			if (oGILTaxCode.Count < 1)
			{
				return true;
			}
			DbCommand cmdSQL = DBFactory.GetCommand(m_eCenterpointDBType);
			cmdSQL.Connection = Connection;
			SortedList<TaxCodeClientKey, Object> oTaxCodeList = new SortedList<TaxCodeClientKey, Object>(10000);
			// Reads every existing pair for all clients into the key set before any change is
			// made, so all decisions in the loop below use this snapshot.
			DbDataReader drGetOldTaxCode = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT TaxCodeID,ClientID FROM TaxCodeClient2", Connection).ExecuteReader();
			while (drGetOldTaxCode.Read())
			{
				oTaxCodeList[new TaxCodeClientKey(Convert.ToInt32(drGetOldTaxCode[0]), (Guid)drGetOldTaxCode[1])] = null;
			}
			drGetOldTaxCode.Close();
			DbParameter paramInt32 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32.DbType = DbType.Int32;
			DbParameter paramGuidType = DBFactory.GetParameter(m_eCenterpointDBType);
			paramGuidType.DbType = DbType.Guid;
			DbParameter paramBoolean = DBFactory.GetParameter(m_eCenterpointDBType);
			paramBoolean.DbType = DbType.Boolean;
			foreach (GuidInt oGI in oGILTaxCode)
			{
				// The three parameter objects are shared, and each statement needs them in a
				// different positional order, so the collection is cleared and refilled for every
				// item.
				cmdSQL.Parameters.Clear();
				int iTaxCodeID = oGI.IntKey;
				Guid pClientID = oGI.GuidKey;
				paramInt32.Value = iTaxCodeID;
				paramGuidType.Value = pClientID;
				paramBoolean.Value = oGI.Display;
				if (oTaxCodeList.ContainsKey(new TaxCodeClientKey(iTaxCodeID, pClientID)))
				{
					if (oGI.Deleted)
					{
						cmdSQL.Parameters.Add(paramInt32);
						cmdSQL.Parameters.Add(paramGuidType);
						cmdSQL.CommandText = "DELETE FROM TaxCodeClient2 WHERE TaxCodeID = ? AND ClientID = ?";
						cmdSQL.ExecuteNonQuery();
					}
					else
					{
						// The display flag comes first here because it is the SET value; the two
						// key parameters follow in WHERE order.
						cmdSQL.Parameters.Add(paramBoolean);
						cmdSQL.Parameters.Add(paramInt32);
						cmdSQL.Parameters.Add(paramGuidType);
						cmdSQL.CommandText = "UPDATE TaxCodeClient2 SET DisplayTaxCode = ? WHERE TaxCodeID = ? AND ClientID = ?";
						cmdSQL.ExecuteNonQuery();
					}
				}
				else
				{
					if (!oGI.Deleted)
					{
						// The order matches the INSERT column list: TaxCodeID, ClientID,
						// DisplayTaxCode.
						cmdSQL.Parameters.Add(paramInt32);
						cmdSQL.Parameters.Add(paramGuidType);
						cmdSQL.Parameters.Add(paramBoolean);
						cmdSQL.CommandText = "INSERT INTO TaxCodeClient2 (TaxCodeID, ClientID, DisplayTaxCode) VALUES (?, ?, ?)";
						cmdSQL.ExecuteNonQuery();
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Returns true at once for an empty list; otherwise runs the merge under the shared lock
		/// with its own connection.
		/// </summary>
		public bool AddTaxCodeForBillingList(GuidIntList oGILTaxCode, Guid ClientID)
		{
			if (oGILTaxCode.Count < 1)
			{
				return true;
			}
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				DbConnection pplusConn = GetDBConnection();

				bool blResult = AddTaxCodeForBillingList(oGILTaxCode, ClientID, pplusConn);

				CloseDBConnection(pplusConn);

				return blResult;
			}//Ticket#2012051610000056 - Thread safe changes.
		}//AddTaxCodeForBillingList

		/// <summary>
		/// Guid.Empty acts as "all clients": it clears the whole TaxCodeClient2 table, while any
		/// other value removes only that client's links.
		/// </summary>
		private void DeleteTaxCodeForBillingList(DbConnection pplusConn, Guid ClientID)
		{
			string strsql;
			if (ClientID != Guid.Empty)
			{
				strsql = "delete from TaxCodeClient2 where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
			}
			else
			{
				strsql = "delete from TaxCodeClient2";
			}
			DbCommand cmdExecDelete = DBFactory.GetCommand(m_eCenterpointDBType, strsql, pplusConn);
			cmdExecDelete.ExecuteNonQuery();
		}
		#endregion

		#region TaxCodeSchedule

		/// <summary>
		/// Uses today's date as the effective date.
		/// </summary>
		public DataSet GetTaxCodeSchedule(int iTaxCodeID)
		{
			return this.GetTaxCodeSchedule(iTaxCodeID, System.DateTime.Today);
		}

		/// <summary>
		/// Returns the non-deleted schedule rows for one tax code whose StartDate to EndDate range,
		/// both ends inclusive, contains the given date. They come back in a DataSet table named
		/// TaxCodeSchedule2, ordered by StartDol. The time part of the date is dropped by the
		/// yyyy-MM-dd format. An ID with no matching rows gives an empty table.
		/// </summary>
		public DataSet GetTaxCodeSchedule(int iTaxCodeID, DateTime EffectiveDate)
		{
			string strSql;
			DbDataAdapter da;
			DataSet ds;
			DbCommand cmd;

			DbConnection pplusConn = GetDBConnection();

			strSql = "SELECT TaxCodeSchedule2.* FROM TaxCodeSchedule2 " +
				" WHERE TaxCodeID = " + iTaxCodeID.ToString() +
				" AND Deleted = 0"
				+ " AND StartDate <= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, EffectiveDate.ToString("yyyy-MM-dd"))
				+ " AND EndDate >= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, EffectiveDate.ToString("yyyy-MM-dd"))
				+ " ORDER BY StartDol";

			cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, pplusConn);
			cmd.CommandType = CommandType.Text;
			using (da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
			{
				ds = new DataSet();
				da.Fill(ds, "TaxCodeSchedule2");
			}
			CloseDBConnection(pplusConn);

			return ds;
		}//GetTaxCodeSchedule
		/// <summary>
		/// Returns every TaxCodeGroup2 row for the tax code, ordered by SeqNum, in a table named
		/// TaxCodeGroup2. Unlike the schedule query, rows marked deleted are included.
		/// </summary>
		public DataSet GetTaxCodeGroup(int iTaxCodeID)
		{
			string strSql;
			DbDataAdapter da;
			DataSet ds;
			DbCommand cmd;

			DbConnection pplusConn = GetDBConnection();

			strSql = "SELECT TaxCodeGroup2.* FROM TaxCodeGroup2 " +
				" WHERE TaxCodeID = " + iTaxCodeID.ToString() +
				" ORDER BY SeqNum";

			cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSql, pplusConn);
			cmd.CommandType = CommandType.Text;
			using (da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
			{
				ds = new DataSet();
				da.Fill(ds, "TaxCodeGroup2");
			}
			CloseDBConnection(pplusConn);
			return ds;
		}

		/// <summary>
		/// Merges group rows into TaxCodeGroup2, keyed by the tax code and child code pair. A pair
		/// already present is updated and any other pair is inserted. Deleted is stored as a value,
		/// never run as a DELETE. An empty list returns true without touching the database.
		/// </summary>
		public bool AddTaxCodeGroups(TaxCodeGroupList oTaxGroups, DbConnection Connection)
		{
			//Ticket#2013112210000035-->
			if (oTaxGroups.Count < 1)
			{
				return true;
			}
			DbCommand cmdSql = DBFactory.GetCommand(m_eCenterpointDBType);
			cmdSql.CommandType = CommandType.Text;
			cmdSql.Connection = Connection;
			// Key set of the existing tax code and child code pairs; the values are always null.
			SortedList<TaxCodeGroupKey, Object> oTaxCodeList = new SortedList<TaxCodeGroupKey, Object>(10000);
			using (DbDataReader drGetOldTaxCode = DBFactory.GetCommand(m_eCenterpointDBType,"SELECT TaxCodeID,ChildCodeID FROM TaxCodeGroup2", Connection).ExecuteReader())
			{
				while (drGetOldTaxCode.Read())
				{
					oTaxCodeList[new TaxCodeGroupKey(Convert.ToInt32(drGetOldTaxCode[0]), Convert.ToInt32(drGetOldTaxCode[1]))] = null;
				}
			}
			DbParameter paramInt32 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32.DbType = DbType.Int32;
			// The parameters are added in the order SeqNum, LastModified, Deleted, TaxCodeID,
			// ChildCodeID. The UPDATE lists its SET columns and then its WHERE keys in that same
			// order, and so does the INSERT column list, so one parameter list binds correctly to
			// either statement.
			cmdSql.Parameters.Add(paramInt32);
			DbParameter paramDateTime = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDateTime.DbType = DbType.DateTime;
			cmdSql.Parameters.Add(paramDateTime);
			DbParameter paramInt32_2 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32_2.DbType = DbType.Int32;
			cmdSql.Parameters.Add(paramInt32_2);
			DbParameter paramInt32_3 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32_3.DbType = DbType.Int32;
			cmdSql.Parameters.Add(paramInt32_3);
			DbParameter paramInt32_4 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32_4.DbType = DbType.Int32;
			cmdSql.Parameters.Add(paramInt32_4);
			foreach (TaxCodeGroup oTaxGroup in oTaxGroups)
			{
				int iTaxCodeID = oTaxGroup.TaxCodeID;
				int iChildCodeID = oTaxGroup.ChildCodeID;
				// Only the command text changes per item, picked by whether the key pair was
				// present when the snapshot was read. For example, pair (5, 7) becomes an UPDATE
				// if it was read above and an INSERT otherwise.
				cmdSql.CommandText = oTaxCodeList.ContainsKey(new TaxCodeGroupKey(iTaxCodeID, iChildCodeID)) ? "UPDATE TaxCodeGroup2 SET SeqNum = ?, LastModified = ?, Deleted = ? WHERE TaxCodeID = ? AND ChildCodeID = ?" : "INSERT INTO TaxCodeGroup2 (SeqNum, LastModified, Deleted, TaxCodeID, ChildCodeID) VALUES (?, ?, ?, ?, ?)";
				paramInt32_3.Value = iTaxCodeID;
				paramInt32_4.Value = iChildCodeID;
				paramInt32.Value = oTaxGroup.SeqNum;
				paramDateTime.Value = oTaxGroup.LastModified;
				paramInt32_2.Value = oTaxGroup.Deleted;
				cmdSql.ExecuteNonQuery();
			}
			return true;
			//Ticket#2013112210000035<--
		}

		/// <summary>
		/// Returns true at once for an empty list; otherwise runs the merge under the shared lock
		/// with its own connection.
		/// </summary>
		public bool AddTaxCodeGroups(TaxCodeGroupList oTaxGroups)
		{
			if (oTaxGroups.Count < 1)
			{
				return true;
			}
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				DbConnection pplusConn = GetDBConnection();

				bool blResult = AddTaxCodeGroups(oTaxGroups, pplusConn);

				CloseDBConnection(pplusConn);

				return blResult;
			}//Ticket#2012051610000056 - Thread safe changes.
		}

		/// <summary>
		/// Removes every row of TaxCodeGroup2 on the caller's connection.
		/// </summary>
		private void DeleteTaxCodeGroups(DbConnection pplusConn)
		{
			string strsql = "delete from TaxCodeGroup2";
			DbCommand cmdExecDelete = DBFactory.GetCommand(m_eCenterpointDBType, strsql, pplusConn);
			cmdExecDelete.ExecuteNonQuery();
		}

		/// <summary>
		/// Merges schedule rows into TaxCodeSchedule2, keyed by tax code, start date and start
		/// amount. A key already present is updated and any other key is inserted. Deleted is
		/// written as a column value, not run as a DELETE. An empty list returns true at once.
		/// </summary>
		public bool AddTaxCodeSchedule(TaxCodeScheduleList oTaxSchedule, DbConnection Connection)
		{
			//Ticket#2013112210000035-->
			if (oTaxSchedule.Count < 1)
			{
				return true;
			}
			DbCommand cmdSql = DBFactory.GetCommand(m_eCenterpointDBType);
			cmdSql.CommandType = CommandType.Text;
			cmdSql.Connection = Connection;
			SortedList<TaxCodeScheduleKey, Object> oTaxCodeList = new SortedList<TaxCodeScheduleKey, Object>(10000);
			using (DbDataReader drGetOldTaxCode = DBFactory.GetCommand(m_eCenterpointDBType,"SELECT TaxCodeID,StartDate,StartDol FROM TaxCodeSchedule2", Connection).ExecuteReader())
			{
				while (drGetOldTaxCode.Read())
				{
					// The key compares an exact DateTime and an exact double, so a start date or
					// start amount that differs even slightly from the stored one counts as a new
					// key and is inserted.
					oTaxCodeList[new TaxCodeScheduleKey(Convert.ToInt32(drGetOldTaxCode[0]), Convert.ToDateTime(drGetOldTaxCode[1]), Convert.ToDouble(drGetOldTaxCode[2]))] = null;
				}
			}
			DbParameter paramDateTime = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDateTime.DbType = DbType.DateTime;
			// Parameters follow the order EndDate, EndDol, Rate, LastModified, Deleted, TaxCodeID,
			// StartDate, StartDol. The UPDATE's SET and WHERE columns and the INSERT's column list
			// use this same order, so the positional binding fits both statements.
			cmdSql.Parameters.Add(paramDateTime);
			DbParameter paramDouble = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDouble.DbType = DbType.Double;
			cmdSql.Parameters.Add(paramDouble);
			DbParameter paramDouble_2 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDouble_2.DbType = DbType.Double;
			cmdSql.Parameters.Add(paramDouble_2);
			DbParameter paramDateTime_2 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDateTime_2.DbType = DbType.DateTime;
			cmdSql.Parameters.Add(paramDateTime_2);
			DbParameter paramInt32 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32.DbType = DbType.Int32;
			cmdSql.Parameters.Add(paramInt32);
			DbParameter paramInt32_2 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramInt32_2.DbType = DbType.Int32;
			cmdSql.Parameters.Add(paramInt32_2);
			DbParameter paramDateTime_3 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDateTime_3.DbType = DbType.DateTime;
			cmdSql.Parameters.Add(paramDateTime_3);
			DbParameter paramDouble_3 = DBFactory.GetParameter(m_eCenterpointDBType);
			paramDouble_3.DbType = DbType.Double;
			cmdSql.Parameters.Add(paramDouble_3);
			foreach (TaxCodeSchedule oTaxSched in oTaxSchedule)
			{
				int iTaxCodeID = oTaxSched.TaxCodeID;
				DateTime dtStartDate = oTaxSched.StartDate;
				double dStartDol = oTaxSched.StartDol;
				// The three key fields pick the statement; the remaining five values are copied
				// from the item either way.
				cmdSql.CommandText = oTaxCodeList.ContainsKey(new TaxCodeScheduleKey(iTaxCodeID, dtStartDate, dStartDol)) ? "UPDATE TaxCodeSchedule2 SET EndDate = ?, EndDol = ?, Rate = ?, LastModified = ?, Deleted = ? WHERE TaxCodeID = ? AND StartDate = ? AND StartDol = ?" : "INSERT INTO TaxCodeSchedule2 (EndDate, EndDol, Rate, LastModified, Deleted, TaxCodeID, StartDate, StartDol) VALUES (?, ?, ?, ?, ?, ?, ?, ?)";
				paramInt32_2.Value = iTaxCodeID;
				paramDateTime_3.Value = dtStartDate;
				paramDouble_3.Value = dStartDol;
				paramDateTime.Value = oTaxSched.EndDate;
				paramDouble.Value = oTaxSched.EndDol;
				paramDouble_2.Value = oTaxSched.Rate;
				paramDateTime_2.Value = oTaxSched.LastModified;
				paramInt32.Value = oTaxSched.Deleted;
				cmdSql.ExecuteNonQuery();
			}
			return true;
			//Ticket#2013112210000035<--
		}

		/// <summary>
		/// Returns true at once for an empty list; otherwise runs the merge under the shared lock
		/// with its own connection.
		/// </summary>
		public bool AddTaxCodeSchedule(TaxCodeScheduleList oTaxSchedule)
		{
			if (oTaxSchedule.Count < 1)
			{
				return true;
			}
			lock (this.m_oLockObject) // Ticket#2012051610000056 - Thread safe changes.
			{
				DbConnection pplusConn = GetDBConnection();

				bool blResult = AddTaxCodeSchedule(oTaxSchedule, pplusConn);

				CloseDBConnection(pplusConn);

				return blResult;
			}//Ticket#2012051610000056 - Thread safe changes.
		}

		/// <summary>
		/// Removes every row of TaxCodeSchedule2 on the caller's connection.
		/// </summary>
		private void DeleteTaxCodeSchedule(DbConnection pplusConn)
		{
			string strsql = "delete from TaxCodeSchedule2";
			DbCommand cmdExecDelete = DBFactory.GetCommand(m_eCenterpointDBType, strsql, pplusConn);
			cmdExecDelete.ExecuteNonQuery();
		}
		#endregion
        #region Order

        /// <summary>
        /// Reads one client's order-integration assembly, class and caption from Clients. The
        /// result always carries the given ClientID. If no row matches, or a column is NULL, the
        /// matching property keeps its default value. The connection is disposed by the using block
        /// rather than through CloseDBConnection.
        /// </summary>
        public ClientOrderIntegrationData GetClientOrderIntegrationData(Guid clientID)
        {
            ClientOrderIntegrationData returnValue = new ClientOrderIntegrationData();
            returnValue.ClientID = clientID;

            using (DbConnection conn = GetDBConnection())
            {
                string query = "SELECT Clients.OrderIntegrationAssembly, Clients.OrderIntegrationClass, Clients.OrderIntegrationCaption from Clients where Clients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, query, conn);
                command.CommandType = CommandType.Text;

                using (DbDataReader dr = command.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        // The direct string cast needs a text column; the NULL check before it
                        // keeps DBNull from reaching the cast.
                        if (dr["OrderIntegrationAssembly"] != DBNull.Value) returnValue.OrderIntegrationAssembly = (string)dr["OrderIntegrationAssembly"];
                        if (dr["OrderIntegrationClass"] != DBNull.Value) returnValue.OrderIntegrationClass = (string)dr["OrderIntegrationClass"];
                        if (dr["OrderIntegrationCaption"] != DBNull.Value) returnValue.OrderIntegrationCaption = (string)dr["OrderIntegrationCaption"];
                    }
                }
            }

            return returnValue;
        }
        #endregion

    }
}//namespace ZALDETIA.LocalDataAccess
