using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml.XPath;
using System.Data;
using System.Data.Sql;
using System.Data.Common;
using System.Security.Cryptography;
using ResourceSchedulingClassLibrary;
using System.Linq;


namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
  		#region TouchTimes OBjects

		#region Get Relationships

		public List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
        {
			string sql;
			List<int> ids = new List<int>();
                
			//Create the database connection.
			DbConnection dbConnection = GetDBConnection();

			// Get the Services
			sql = "SELECT TouchTimeServiceID from TouchTimeRelationships ";

			// With both IDs at zero no WHERE clause is added, so every service ID in the table
			// comes back, duplicates included. A negative ID in either position also adds no
			// filter when the other is not positive.
			if (problemID > 0 && componentID > 0)
			{
				sql += $"where TouchTimeProblemID = {problemID} AND TouchTimeComponentID = {componentID}";
			}
			else if (problemID > 0 && componentID == 0)
			{
				sql += $"where TouchTimeProblemID = {problemID}";
			}
			else if (problemID == 0 && componentID > 0)
			{
				sql += $"where TouchTimeComponentID = {componentID}";
			}

			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, dbConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			DbDataReader reader = command.ExecuteReader();

			while (reader.Read())
			{
				ids.Add(Convert.ToInt32(reader[0]));
			}
			//Close the data reader.
			reader.Close();

			//Close the database connection.
			CloseDBConnection(dbConnection);

			return ids;
		}


		public List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
		{
			string sql;
			List<int> ids = new List<int>();

			//Create the database connection.
			DbConnection dbConnection = GetDBConnection();

			// Get the Problems
			sql = "SELECT TouchTimeProblemID from TouchTimeRelationships ";

			// This uses the same filter rules as the service lookup: an ID of zero means "any",
			// and with both at zero every row is returned.
			if (serviceID > 0 && componentID > 0)
			{
				sql += $"where TouchTimeServiceID = {serviceID} AND TouchTimeComponentID = {componentID}";
			}
			else if (serviceID > 0 && componentID == 0)
			{
				sql += $"where TouchTimeServiceID = {serviceID}";
			}
			else if (serviceID == 0 && componentID > 0)
			{
				sql += $"where TouchTimeComponentID = {componentID}";
			}

			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, dbConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			DbDataReader reader = command.ExecuteReader();

			while (reader.Read())
			{
				ids.Add(Convert.ToInt32(reader[0]));
			}
			//Close the data reader.
			reader.Close();

			//Close the database connection.
			CloseDBConnection(dbConnection);

			return ids;
		}

		public List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
		{
			string sql;
			List<int> ids = new List<int>();

			//Create the database connection.
			DbConnection dbConnection = GetDBConnection();

			// Get the Components
			sql = "SELECT TouchTimeComponentID from TouchTimeRelationships ";

			// This uses the same filter rules as the service lookup: an ID of zero means "any",
			// and with both at zero every row is returned.
			if (serviceID > 0 && problemID > 0)
			{
				sql += $"where TouchTimeServiceID = {serviceID} AND TouchTimeProblemID = {problemID}";
			}
			else if (serviceID > 0 && problemID == 0)
			{
				sql += $"where TouchTimeServiceID = {serviceID}";
			}
			else if (serviceID == 0 && problemID > 0)
			{
				sql += $"where TouchTimeProblemID = {problemID}";
			}

			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, dbConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			DbDataReader reader = command.ExecuteReader();

			while (reader.Read())
			{
				ids.Add(Convert.ToInt32(reader[0]));
			}
			//Close the data reader.
			reader.Close();

			//Close the database connection.
			CloseDBConnection(dbConnection);

			return ids;
		}


		#endregion Get Relationships

		#region Get TouchTime Objects

		public TouchTimeDataList GetAllTouchTimeData(TouchTimesContext eContext, int licenseID)
		{
			string sql;

			DbDataReader oDR;

			//Create the database connection.
			DbConnection oConnection;

			TouchTimeDataList alData = new TouchTimeDataList();

			//Create the database connection.
			oConnection = GetDBConnection();

			string tableName = eContext.ToString();
			// Client, Site and UnitType contexts read from a table named after the context plus
			// "V2"; every other context reads from the table named exactly as the enum value.
			// SaveTouchTimeData applies the same mapping, so the two must change together.
			if (eContext == TouchTimesContext.Client || eContext == TouchTimesContext.Site || eContext == TouchTimesContext.UnitType)
			{
				tableName += "V2";
			}

			sql = $"SELECT * FROM {tableName} WHERE LicenseID = {licenseID}";

			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			oDR = command.ExecuteReader();

			//Loop through the rows returned	and build the list
			while (oDR.Read())
			{
				//Create the TouchTime Data object
				TouchTimeData tObject = new TouchTimeData();

				//Load the object with data.
				if (oDR["ID"] != DBNull.Value) tObject.ID = Convert.ToInt32(oDR["ID"]);
				if (oDR["Code"] != DBNull.Value) tObject.Code = Convert.ToString(oDR["Code"]);
				if (oDR["Name"] != DBNull.Value) tObject.Name = Convert.ToString(oDR["Name"]);
				if (oDR["Description"] != DBNull.Value) tObject.Description = Convert.ToString(oDR["Description"]);

				alData.Add(tObject);
			}

			//Close the data reader.
			oDR.Close();

			//Close the database connection.
			CloseDBConnection(oConnection);

			return alData;
		}

		#endregion Get TouchTime Objects

		#region Save TouchTime Objects

		public bool SaveTouchTimeData(TouchTimesContext eContext, TouchTimeDataList alData, int licenseID, DbConnection Connection)
		{
			string sql;

			DbDataAdapter oDataAdapter;

			DbCommand oDbCommand;

			DataSet oDataSet = new DataSet();

			// Get the table
			string tableName = eContext.ToString();

			// This mapping must match the one in GetAllTouchTimeData, or saved rows land in a
			// table the reader never queries.
			if (eContext == TouchTimesContext.Client || eContext == TouchTimesContext.Site || eContext == TouchTimesContext.UnitType)
			{
				tableName += "V2";
			}

			// Clear out the table's existing values.
			sql = $"DELETE FROM {tableName}";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;
			oDbCommand.ExecuteNonQuery();

			// List out all of the values for the table
			sql = $"SELECT * FROM {tableName} WHERE 1 = 0";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;

			//Create the data adapter.
			oDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oDbCommand);

			using (oDataAdapter)
			{
				DBFactory.BuildCommand(this.m_eCenterpointDBType, oDataAdapter);

				// AddWithKey also loads the primary key from the schema. Two items in the list
				// with the same key then throw when they are added to the table.
				oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

				//Populate the data.
				oDataAdapter.Fill(oDataSet, tableName);

				foreach (TouchTimeData tData in alData)
				{
					DataRow oNewRow = oDataSet.Tables[0].NewRow();

					oNewRow["ID"] = tData.ID;
					oNewRow["Code"] = tData.Code;
					oNewRow["Name"] = tData.Name;
					oNewRow["Description"] = tData.Description;
					oNewRow["LicenseID"] = licenseID;

					//add it to our table
					oDataSet.Tables[0].Rows.Add(oNewRow);
				}

				// Update sends one INSERT for each row added above. An exception here propagates,
				// and the DELETE above has already run.
				oDataAdapter.Update(oDataSet, tableName);
			} // End Using

			// This always returns true, and failures surface only as exceptions.
			return true;
		}

		/// <summary>
		/// This overload takes the instance lock and uses its own connection. The overload that
		/// takes a connection does no locking, so the caller must serialize it.
		/// </summary>
		public bool SaveTouchTimeData(TouchTimesContext eContext, TouchTimeDataList alData, int licenseID)
		{
			lock (this.m_oLockObject)
			{
				//Create the database connection.
				DbConnection oConnection = GetDBConnection();

				bool bReturn = SaveTouchTimeData(eContext, alData, licenseID, oConnection);

				//Close the database connection.
				CloseDBConnection(oConnection);

				return bReturn;
			}
		}

		#endregion Save TouchTime Objects

		#region Get and Save Relationships

		public TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			string sql;

			DbDataReader oDR;

			//Create the database connection.
			DbConnection oConnection;

			TouchTimeRelationshipList alData = new TouchTimeRelationshipList();

			//Create the database connection.
			oConnection = GetDBConnection();

			sql = "SELECT * FROM TouchTimeRelationships ";
			// A zero or negative ID compares the column with itself, which keeps that filter from
			// narrowing the rows. A row whose column is NULL still drops out, because NULL = NULL
			// is not true in SQL.
			sql += $"WHERE TouchTimeComponentID = {(ComponentID > 0 ? ComponentID.ToString() : "TouchTimeComponentID")}";
			// The trailing space in this fallback column name does no harm, because it only adds
			// whitespace to the query text.
			sql += $" AND TouchTimeServiceID = {(ServiceID > 0 ? ServiceID.ToString() : "TouchTimeServiceID ")}";
			sql += $" AND TouchTimeProblemID = {(ProblemID > 0 ? ProblemID.ToString() : "TouchTimeProblemID")}";
			sql += $" AND TouchTimeID = {(TouchTimeID > 0 ? TouchTimeID.ToString() : "TouchTimeID")}";

			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			oDR = command.ExecuteReader();

			//Loop through the rows returned	and build the list
			while (oDR.Read())
			{
				//Create the TouchTime Data object
				TouchTimeRelationship tObject = new TouchTimeRelationship();

				//Load the object with data.
				tObject.ComponentID = Convert.ToInt32(oDR["TouchTimeComponentID"]);
				tObject.ServiceID = Convert.ToInt32(oDR["TouchTimeServiceID"]);
				tObject.ProblemID= Convert.ToInt32(oDR["TouchTimeProblemID"]);
				tObject.TouchTimeID = Convert.ToInt32(oDR["TouchTimeID"]);

				alData.Add(tObject);
			}

			//Close the data reader.
			oDR.Close();

			//Close the database connection.
			CloseDBConnection(oConnection);

			return alData;
		}

		public bool SaveTouchTimeRelationships(TouchTimeRelationshipList alRelationships, DbConnection Connection)
		{
			string sql;

			DbDataAdapter oDataAdapter;

			DbCommand oDbCommand;

			DataSet oDataSet = new DataSet();

			// Get the table
			string tableName = "TouchTimeRelationships";

			// Clear out the table's existing values.
			sql = $"DELETE FROM {tableName}";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;
			oDbCommand.ExecuteNonQuery();

			// List out all of the values for the table
			sql = $"SELECT * FROM {tableName} WHERE 1 = 0";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;

			//Create the data adapter.
			oDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oDbCommand);

			using (oDataAdapter)
			{
				DBFactory.BuildCommand(this.m_eCenterpointDBType, oDataAdapter);

				oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

				//Populate the data.
				oDataAdapter.Fill(oDataSet, tableName);

				foreach (TouchTimeRelationship relationship in alRelationships)
				{
					DataRow oNewRow = oDataSet.Tables[0].NewRow();

					oNewRow["TouchTimeProblemID"] = relationship.ProblemID;
					oNewRow["TouchTimeComponentID"] = relationship.ComponentID;
					oNewRow["TouchTimeServiceID"] = relationship.ServiceID;
					oNewRow["TouchTimeID"] = relationship.TouchTimeID;

					//add it to our table
					oDataSet.Tables[0].Rows.Add(oNewRow);
				}

				oDataAdapter.Update(oDataSet, tableName);
			} // End Using

			return true;
		}

		/// <summary>
		/// This overload locks and opens its own connection around the unlocked overload that takes
		/// a connection.
		/// </summary>
		public bool SaveTouchTimeRelationships(TouchTimeRelationshipList alRelationships)
		{
			lock (this.m_oLockObject)
			{
				//Create the database connection.
				DbConnection oConnection = GetDBConnection();

				bool bReturn = SaveTouchTimeRelationships(alRelationships, oConnection);

				//Close the database connection.
				CloseDBConnection(oConnection);

				return bReturn;
			}
		}

		#endregion Get and Save Relationships

		#region TouchTime PRICING

		public TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
		{
			string sql;

			DbDataReader oDR;

			//Create the database connection.
			DbConnection oConnection;

			TouchTimePricingList alData = new TouchTimePricingList();

			//Create the database connection.
			oConnection = GetDBConnection();

			// The license filter is always applied. A null crew size or rate type means that
			// column is not filtered.
			sql = "SELECT * FROM TouchTimePricing";
			
			// Add the License
			sql += $" WHERE LicenseID = {licenseID}";
			
			// Crew Size
			if (CrewSize != null) sql += $" AND CrewSize = {CrewSize}";
			
			// Rate Type
			if (RateType != null) sql += $" AND RateType = {RateType}";


			//Create the command
			DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
			command.CommandType = CommandType.Text;

			//Execute the command. and read in returned data.
			oDR = command.ExecuteReader();

			//Loop through the rows returned	and build the list
			while (oDR.Read())
			{
				//Create the TouchTime Data object
				TouchTimePricing tObject = new TouchTimePricing();

				//Load the object with data.
				tObject.CrewSize = Convert.ToInt32(oDR["CrewSize"]);
				tObject.RateType = (TouchTimeRateType)Convert.ToInt32(oDR["RateType"]);
				// Rate is stored and read as a single-precision float.
				tObject.Rate = (float)Convert.ToSingle(oDR["Rate"]);
				tObject.Interval = Convert.ToInt32(oDR["TimeInterval"]);
				// A NULL MinChargeFactor or MinChargeCutoff leaves the object's default value in
				// place.
				if (oDR["MinChargeFactor"] != DBNull.Value) tObject.MinChargeFactor = Convert.ToInt32(oDR["MinChargeFactor"]);
				if (oDR["MinChargeCutoff"] != DBNull.Value) tObject.MinChargeCutoff = Convert.ToInt32(oDR["MinChargeCutoff"]);

				alData.Add(tObject);
			}

			//Close the data reader.
			oDR.Close();

			//Close the database connection.
			CloseDBConnection(oConnection);

			return alData;
		}

		#region SAVE Touch Time Pricing



		public bool SaveTouchTimePricing(TouchTimePricingList alPricing, int licenseID, DbConnection Connection)
		{
			string sql;

			DbDataAdapter oDataAdapter;

			DbCommand oDbCommand;

			DataSet oDataSet = new DataSet();

			// Get the table
			string tableName = "TouchTimePricing";

			// Clear out the table's existing values.
			sql = $"DELETE FROM {tableName}";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;
			oDbCommand.ExecuteNonQuery();

			// List out all of the values for the table
			sql = $"SELECT * FROM {tableName} WHERE 1 = 0";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;

			//Create the data adapter.
			oDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oDbCommand);

			using (oDataAdapter)
			{
				DBFactory.BuildCommand(this.m_eCenterpointDBType, oDataAdapter);

				oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

				//Populate the data.
				oDataAdapter.Fill(oDataSet, tableName);

				foreach (TouchTimePricing tData in alPricing)
				{
					DataRow oNewRow = oDataSet.Tables[0].NewRow();

					oNewRow["CrewSize"] = tData.CrewSize;
					// The enum value is stored in the row directly, and the reader casts the
					// stored integer back to TouchTimeRateType.
					oNewRow["RateType"] = tData.RateType;
					oNewRow["Rate"] = tData.Rate;
					oNewRow["TimeInterval"] = tData.Interval;
					oNewRow["MinChargeFactor"] = tData.MinChargeFactor;
					oNewRow["MinChargeCutoff"] = tData.MinChargeCutoff;
					oNewRow["LicenseID"] = licenseID;

					//add it to our table
					oDataSet.Tables[0].Rows.Add(oNewRow);
				}

				oDataAdapter.Update(oDataSet, tableName);
			} // End Using


			return true;
		}

		/// <summary>
		/// This overload locks and opens its own connection around the unlocked overload that takes
		/// a connection.
		/// </summary>
		public bool SaveTouchTimePricing(TouchTimePricingList alPricing, int licenseID)
		{
			lock (this.m_oLockObject)
			{
				//Create the database connection.
				DbConnection oConnection = GetDBConnection();

				bool bReturn = SaveTouchTimePricing(alPricing, licenseID, oConnection);

				//Close the database connection.
				CloseDBConnection(oConnection);

				return bReturn;
			}
		}


		#endregion save Touch Time Pricing






		#endregion TouchTime PRICING


		#region Line Item

		/// <summary>
		/// Function to useed in pulling the additional charts for a line item from its database table.
		/// </summary>
		/// <param name="gLineItemID"></param>
		/// <returns></returns>
		public List<ZALDETIA.CommonLibrary.LineItemAdditionalCharge> GetLineItemAdditionalChargesByLineItemID(System.Guid gLineItemID)
		{
			// This always returns null, so callers must handle null rather than an empty list.
			return null;
		}

		/// <summary>
		/// Function to get the Install Line Modifications for a line item
		/// </summary>
		/// <param name="gLineItemID"></param>
		/// <returns></returns>
		public List<ZALDETIA.CommonLibrary.LineItemInstallLineModification> GetLineItemInstallLineModification(System.Guid gLineItemID)
		{
			// This always returns null.
			return null;
		}
		#endregion Line Item


		#region Appointments

		/// <summary>
		/// Returns a the Appointment Quote that has been scheduled for this task.
		/// </summary>
		/// <param name="ID"></param>
		/// <returns></returns>
		public List<AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID)
		{
			// This always returns null.
			return null;
		}


		#endregion Appointments


		#endregion TouchTimes


		#region Helper Functions
		/// <summary>
		/// Method that helps facilitate the building of the database query that uses a customer list to 
		/// restrict the results to the set of clients we are interested in.
		/// </summary>
		/// <param name="CustomerIDList"></param>
		/// <returns></returns>
		private String GetClientListSQL(ZALDETIA.CommonLibrary.ClientsList ClientsList)
		{
			// This builds a parenthesized, comma-separated list of GUID literals for use after IN.
			// A null or empty list yields "()".
			System.Text.StringBuilder sbSQL = new System.Text.StringBuilder();

			sbSQL.Append("(");
			if (ClientsList != null)
			{
				// bFirst stays false until the first item is written, so a comma is placed only
				// before the second and later items.
				bool bFirst = false;

				foreach (Clients client in ClientsList)
				{
					if (bFirst) sbSQL.Append(",");
					else bFirst = true;

					sbSQL.Append(ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, client.ClientID));
				}
			}
			sbSQL.Append(")");

			return sbSQL.ToString();
		}

		/// <summary>
		/// This is the same as the ClientsList overload but takes raw IDs. A null list yields "()".
		/// </summary>
		private String GetClientListSQL(List<Guid> lClientIds)
		{
			System.Text.StringBuilder sbSQL = new System.Text.StringBuilder();
			sbSQL.Append("(");
			if (lClientIds != null)
			{
				bool bFirst = false;
				foreach (Guid gClientID in lClientIds)
				{
					if (bFirst)
						sbSQL.Append(",");
					else
						bFirst = true;

					sbSQL.Append(ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, gClientID));
				}
			}
			sbSQL.Append(")");

			return sbSQL.ToString();
		}

		/// <summary>
		/// This groups client IDs by their LastClientSync value. A NULL sync value, or a client
		/// missing from the table, is filed under DateTime.MinValue. An empty list returns an empty
		/// dictionary without querying, and a null list throws.
		/// </summary>
		public Dictionary<DateTime, List<Guid>> GetLastClientSyncDates(ClientsList clientsList, DbConnection dbConnection)
		{
			Dictionary<DateTime, List<Guid>> dicResult = new Dictionary<DateTime, List<Guid>>();
			if (clientsList.Count > 0)
			{
				// This copy starts as every requested ID. IDs found in the table are removed
				// below, so what remains is the clients with no row.
				List<Guid> lClientIDs = new List<Guid>(clientsList.ConvertAll(
								delegate(Clients client)
								{
									return client.ClientID;
								}));
				string sql = "SELECT ClientID, LastClientSync FROM Clients WHERE ClientID IN " + this.GetClientListSQL(clientsList) + " ORDER By LastClientSync";
				using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, dbConnection))
				{
					command.CommandType = CommandType.Text;
					using (DbDataReader reader = command.ExecuteReader())
					{
						DateTime dtLastClientSync = DateTime.MinValue;
						while (reader.Read())
						{
							// The value is reset for each row so that a NULL does not inherit the
							// previous row's date.
							dtLastClientSync = DateTime.MinValue;
							if (reader["LastClientSync"] != DBNull.Value)
								dtLastClientSync = Convert.ToDateTime(reader["LastClientSync"]);
							if (!dicResult.ContainsKey(dtLastClientSync))
								dicResult.Add(dtLastClientSync, new List<Guid>());
							Guid gClientId = (Guid)reader["ClientID"];
							dicResult[dtLastClientSync].Add(gClientId);
							lClientIDs.Remove(gClientId);
						}
					}
				}
				// A client with no row in Clients is treated like one that has never synced.
				foreach (Guid gClientId in lClientIDs)
				{
					if (!dicResult.ContainsKey(DateTime.MinValue))
						dicResult.Add(DateTime.MinValue, new List<Guid>());
					dicResult[DateTime.MinValue].Add(gClientId);
				}
			}
			return dicResult;
		}


		/// <summary>
		/// This function returns the LastClientSync for the specified list of clients, rturned as the minimum
		/// </summary>
		/// <param name="ClientsList"></param>
		/// <param name="databaseConnection"></param>
		/// <returns></returns>
		public DateTime GetLastClientSync(ClientsList alClients, DbConnection Connection)
		{
			DateTime dReturnDate = DateTime.MinValue;

			DbDataReader oDR = null;

			if (alClients.Count > 0)
			{
				try
				{
					//Build the query, selecting minimum last client sync
					String sql = "SELECT MIN(LastClientSync) AS LastClientSync FROM Clients WHERE ClientID IN " +
							this.GetClientListSQL(alClients);

					//Create the command
					DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
					command.CommandType = CommandType.Text;

					//Execute the command. and read in returned data.
					oDR = command.ExecuteReader();

					if (oDR.Read())
					{
						if (oDR["LastClientSync"] != DBNull.Value)
							dReturnDate = Convert.ToDateTime(oDR["LastClientSync"]);
					}
				}
				finally
				{
					if (oDR != null)
						oDR.Dispose();
				}
			}

			return dReturnDate;
		}

		/// <summary>
		/// This function returns the LastClientSync for the specified list of clients, rturned as the minimum
		/// </summary>
		/// <param name="ClientsList"></param>
		/// <returns></returns>
		public DateTime GetLastClientSync(ClientsList alClients)
		{
			DateTime dReturnDate = DateTime.MinValue;

			if (alClients.Count > 0)
			{
				lock (this.m_oLockObject)
				{
					//Get connection
					DbConnection oConnection = GetDBConnection();

					try
					{
						//Get last client sync date
						dReturnDate = GetLastClientSync(alClients, oConnection);
					}
					finally
					{
						//Close connection
						CloseDBConnection(oConnection);
					}
				}
			}
			return dReturnDate;
		}

		/// <summary>
		/// Updates the LastClientSync field for the specified list of clients.
		/// </summary>
		/// <param name="ClientsList"></param>
		/// <param name="dtLastUpdate"></param>
		public void UpdateLastClientSync(ClientsList clientsList, DateTime lastUpdateDate, DbConnection databaseConnection)
		{
			if (clientsList.Count > 0)
			{
				this.UpdateLastClientSync(clientsList.ConvertAll(
							delegate(Clients client)
							{
								return client.ClientID;
							}), lastUpdateDate, databaseConnection);
			}
		}
		/// <summary>
		/// This sets one timestamp on all the listed clients in a single UPDATE. An empty list
		/// sends nothing, and a null list throws.
		/// </summary>
		public void UpdateLastClientSync(List<Guid> clientIDs, DateTime lastUpdateDate, DbConnection databaseConnection)
		{
			if (clientIDs.Count > 0)
			{
				//Build the query, setting the last client sync
				string sql = "UPDATE Clients Set LastClientSync = " + DBFactory.GetDateSyntax(this.m_eCenterpointDBType, lastUpdateDate.ToString("yyyy-MM-dd HH:mm:ss")) + " WHERE ";

				//Client IDs are separated with a comma so include client ID in query, needs an "IN" clause
				sql += "ClientID IN (";

				//Append each client ID along with a comma to separate them
				foreach (Guid clientId in clientIDs)
					sql += ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, clientId) + ",";

				//Remove last comma entry
				sql = sql.Remove(sql.LastIndexOf(","));

				//Close IN clause
				sql += ")";

				//Create the command
				using (DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, databaseConnection))
				{
					command.CommandType = CommandType.Text;
					//Execute the command.
					command.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Updates the LastClientSync field for the specified list of clients.
		/// </summary>
		/// <param name="ClientsList"></param>
		/// <param name="dtLastUpdate"></param>
		public void UpdateLastClientSync(ClientsList alClients, DateTime dtLastUpdate)
		{
			if (alClients.Count > 0)
			{
				lock (this.m_oLockObject)
				{
					//Get connection
					DbConnection oConnection = GetDBConnection();

					try
					{
						//Use unlocked updater.
						UpdateLastClientSync(alClients, dtLastUpdate, oConnection);
					}
					finally
					{
						//Close connection
						CloseDBConnection(oConnection);
					}
				}
			}
		}
		/// <summary>
		/// This overload locks and opens its own connection, then calls the unlocked overload that
		/// takes a connection.
		/// </summary>
		public void UpdateLastClientSync(List<Guid> clientIDs, DateTime lastUpdateDate)
		{
			if (clientIDs.Count > 0)
			{
				lock (this.m_oLockObject)
				{
					//Get connection
					DbConnection oConnection = GetDBConnection();

					try
					{
						//Use unlocked updater.
						UpdateLastClientSync(clientIDs, lastUpdateDate, oConnection);
					}
					finally
					{
						//Close connection
						CloseDBConnection(oConnection);
					}
				}
			}
		}




		#endregion Helpers


		#region Processing Lock Implementation


		/// <summary>
		/// This method is used to shortcut the process of getting the ProcessingLock GUID with Add from both the LDA and the ThreadLevel-DA 
		/// instance (which in the case of Local processes, is the same)
		/// without using the lock object and creating a deadlock.  It returns the processing lock.
		/// </summary>
		/// <param name="LocalDataAccess"></param>
		/// <param name="ThreadDataAccess"></param>
		public static Guid ObtainProcessingLockID(clsDataAccess LocalDataAccess, clsDataAccess ThreadDataAccess)
		{
			Guid gProcessingLockID = Guid.Empty;
			if (LocalDataAccess != null) gProcessingLockID = LocalDataAccess.AddProcessingLockID();
			if (ThreadDataAccess != null)
			{
				// This covers the case where there is no local instance, or the local add returned
				// an empty GUID.
				if (gProcessingLockID == Guid.Empty) gProcessingLockID = Guid.NewGuid();
				ThreadDataAccess.AddProcessingLockID(gProcessingLockID);
			}
			return gProcessingLockID;
		}
		/// <summary>
		/// Each instance that is not null has the ID removed, which mirrors ObtainProcessingLockID.
		/// </summary>
		public static void RemoveProcessingLockID(Guid LockID, clsDataAccess LocalDataAccess, clsDataAccess ThreadDataAccess)
		{
			if (LocalDataAccess != null) LocalDataAccess.RemoveProcessingLockID(LockID);
			if (ThreadDataAccess != null) ThreadDataAccess.RemoveProcessingLockID(LockID);
		}

		#endregion



		#region Client Held Item Implementation

		#region HeldItemType
		public HeldItemTypeList GetHeldItemTypes()
		{
			string sql;

			DbDataReader oDR;

			HeldItemTypeList lHeldItems = new HeldItemTypeList();

			//Create the database connection.
			using (DbConnection oConnection = GetDBConnection())
			{
				//Build the query, selecting all held item types
				sql = "SELECT * from HeldItemTypes";

				//Create the command
				DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
				command.CommandType = CommandType.Text;

				//Execute the command. and read in returned data.
				using (oDR = command.ExecuteReader())
				{
					while (oDR.Read())
					{
						HeldItemType eHeldItem = new HeldItemType();
						eHeldItem.HeldItemTypeID = Convert.ToInt32(oDR["HeldItemTypeID"]);
						eHeldItem.Name = oDR["Name"].ToString();
						// A NULL Inactive value leaves Active at the object's default.
						if (oDR["Inactive"] != DBNull.Value)
							eHeldItem.Active = !Convert.ToBoolean(oDR["Inactive"]);

						lHeldItems.Add(eHeldItem);
					}
				} // end using
			} // end using

			return lHeldItems;
		}


		public bool SaveHeldItemTypes(HeldItemTypeList lHeldItems, DbConnection Connection)
		{
			DbCommand oDbCommand;

			// This clears all held item types before the list is re-inserted, so the list must be
			// complete. No CommandType is set here, and the command's default applies.
			string sql = @"DELETE FROM HeldItemTypes";
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);

			oDbCommand.ExecuteNonQuery();

			sql = "Select * from HeldItemTypes where 1=0";

			//Create the command
			oDbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, Connection);
			oDbCommand.CommandType = CommandType.Text;

			//Create the data adapter.
			DbDataAdapter oDataAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oDbCommand);

			using (oDataAdapter)
			{
				//Create a data set for the Held Item Types.
				DataSet oDataSet = new DataSet();

				DBFactory.BuildCommand(this.m_eCenterpointDBType, oDataAdapter);
				oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

				//Populate the tables.
				oDataAdapter.Fill(oDataSet, "HeldItemTypes");

				foreach (HeldItemType Item in lHeldItems)
				{
					DataRow oNewRow = oDataSet.Tables[0].NewRow();

					oNewRow["HeldItemTypeID"] = Item.HeldItemTypeID;
					oNewRow["Name"] = Item.Name;
					// An active item is stored as NULL rather than false, and only inactive items
					// store true. The reader treats NULL as leaving the default in place.
					oNewRow["Inactive"] = (Item.Active ? DBNull.Value : (object)true);
		
					//add it to our table
					oDataSet.Tables[0].Rows.Add(oNewRow);
				}

				oDataAdapter.Update(oDataSet, "HeldItemTypes");

			} // End Using

			return true;
		}

		public bool SaveHeldItemTypes(HeldItemTypeList lHeldItems)
		{
			lock (this.m_oLockObject)
			{
				//Create the database connection.
				DbConnection oConnection = GetDBConnection();

				bool bReturn = SaveHeldItemTypes(lHeldItems, oConnection);

				//Close the database connection.
				CloseDBConnection(oConnection);

				return bReturn;
			}
		}
		#endregion HeldItemType



		#endregion Client Held Items

       

        /// <summary>
        /// The defaults are zero days and HandDeliver. These are returned when the client row is
        /// missing or a column is NULL.
        /// </summary>
        public void GetClientRetentionDefaults(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod)
        {
            iRetentionBillDateTimespan = 0;
            eDeliveryMethod = HeldItemDeliveryMethods.HandDeliver;
            DbDataReader oDR = null;

            //Create the database connection.
            using (DbConnection oConnection = GetDBConnection())
            {
                //Build the query, selecting the client's retention defaults
                string sql = "SELECT RetentionBillDateTimespan, DefaultHeldItemDeliveryMethod FROM Clients ";
                sql += "WHERE ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, gClientID);

                //Create the command
                DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
                command.CommandType = CommandType.Text;

                //Execute the command. and read in returned data.
                using (oDR = command.ExecuteReader())
                {
                    if (oDR.Read())
                    {
                        if (oDR["RetentionBillDateTimespan"] != DBNull.Value)
                            iRetentionBillDateTimespan = Convert.ToInt32(oDR["RetentionBillDateTimespan"]);

                        if (oDR["DefaultHeldItemDeliveryMethod"] != DBNull.Value)
                            eDeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(oDR["DefaultHeldItemDeliveryMethod"]);
                    }
                } // End using
            } // End using
        }

		/// <summary>
		/// This returns 0 when the client row is missing or the percentage is NULL.
		/// </summary>
		public float GetDefaultRetentionPct(Guid gClientID)
		{
			float fReturn = 0;
			DbDataReader oDR = null;

			//Create the database connection.
			using (DbConnection oConnection = GetDBConnection())
			{
				//Build the query, selecting the client's default retention percentage
				string sql = "SELECT DefaultRetentionPct FROM Clients ";
				sql += "WHERE ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, gClientID);

				//Create the command
				DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, sql, oConnection);
				command.CommandType = CommandType.Text;

				//Execute the command. and read in returned data.
				using (oDR = command.ExecuteReader())
				{
					if (oDR.Read())
					{
						if (oDR["DefaultRetentionPct"] != DBNull.Value)
							fReturn = Convert.ToSingle(oDR["DefaultRetentionPct"]);
					}
				} // End using
			} // End using

			return fReturn;
		}

	}
}
