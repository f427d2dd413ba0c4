using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Patriot+ DMO Automater Archive Log records expose methods

        /// <summary>
        /// Retrieves a list of archive DMO Automation errors for the specified criteria, sorted by occurrence time descending.
        /// </summary>
        /// <param name="search">The criteria for the search</param>
        /// <param name="source">The archive database (or GUID) from which to retreive these errors</param>
        /// <returns>The list of errors</returns>
        public override ArchiveDMOAutomationErrorList GetArchiveDMOAutomationErrors(ArchiveLogSearch search, ArchiveLogViewSource source)
        {
            // Both dates are required; DateTime.MinValue is treated as "not set" and rejected
            // before any connection is opened.
            if (search.StartDate == DateTime.MinValue || search.StopDate == DateTime.MinValue)
            {
                throw new Exception("ERROR - start/stop dates must be specified");
            }

            // The list is created inside the delegate, so a retried attempt starts from an empty
            // list and never repeats rows from a failed attempt.
            return CreateSqlServerRetry(GetSqlConnection(source)).ExecuteWithRetry<ArchiveDMOAutomationErrorList>((SqlConnection conn) =>
            {
                ArchiveDMOAutomationErrorList errorList = new ArchiveDMOAutomationErrorList();

                // MaxRecords is an int, so only digits are appended to the TOP clause.
                string sSql = "select top " + search.MaxRecords.ToString() + "  WareHouseID, UserName, Source, ErrorMessage, OccurrenceTime, Command, Notes from DMOAutomationErrors";

                // Only the date parts of StartDate and StopDate are sent, so any time of day on
                // the search criteria is ignored.
                sSql += " Where Convert(varchar(10),OccurrenceTime,101) Between Convert(dateTime,@StartDate) AND Convert(dateTime,@StopDate) ";

                // A null or empty UserName means no user filter. This one flag controls both the
                // WHERE clause and the parameter, so the SQL text and its parameters always stay
                // in step.
                bool filterUserName = (search.UserName != null) && (search.UserName.Length > 0);
                if (filterUserName)
                {
                    sSql += " and UserName = @UserName";
                }

                // Newest errors come first. Combined with TOP, this returns the latest MaxRecords
                // rows in the date range.
                sSql += " order by OccurrenceTime DESC ";

                using (SqlCommand cmd = new SqlCommand(sSql, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@StartDate", search.StartDate.Date);
                    cmd.Parameters.AddWithValue("@StopDate", search.StopDate.Date);

                    if (filterUserName)
                    {
                        cmd.Parameters.AddWithValue("@UserName", search.UserName);
                    }
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ArchiveDMOAutomationError error = new ArchiveDMOAutomationError();
                            // WarehouseID and UserName are read with no DBNull check. A NULL in
                            // either column makes GetInt32 or GetString throw, and the whole read
                            // fails.
                            error.WarehouseID = reader.GetInt32(0);
                            error.UserName = reader.GetString(1);

                            // The remaining columns may be NULL. When they are, the property keeps
                            // its default value.
                            if (!reader.IsDBNull(2))
                            {
                                error.Source = reader.GetString(2);
                            }
                            if (!reader.IsDBNull(3))
                            {
                                error.ErrorMessage = reader.GetString(3);
                            }
                            if (!reader.IsDBNull(4))
                            {
                                error.OccurenceTime = reader.GetDateTime(4);
                            }
                            if (!reader.IsDBNull(5))
                            {
                                error.Command = reader.GetString(5);
                            }
                            if (!reader.IsDBNull(6))
                            {
                                error.Notes = reader.GetString(6);
                            }
                            errorList.Add(error);
                        }
                    }
                }
                return errorList;
            });
        }

        #endregion

        #region Touch Time Data Elements

		/// <summary>
		/// Gets the touch time based on the given ID
		/// </summary>
		/// <param name="ID">The ID of the touch time to retrieve</param>
		/// <returns>A TouchTime object based on the given ID</returns>		
		public override TouchTime GetTouchTime(int ID)
		{
			// If no row matches, a new TouchTime with default values (ID 0) is returned, never
			// null.
			return m_oRetry.ExecuteWithRetry<TouchTime>(conn =>
			{
				TouchTime oTouchTime = new TouchTime();
				using (SqlCommand c = new SqlCommand("GetTouchTime", conn))
				{
					c.CommandType = CommandType.StoredProcedure;
					c.CommandTimeout = CommandTimeOut;
					c.Parameters.AddWithValue("@ID", ID);
					using (SqlDataReader r = c.ExecuteReader())
					{
						if (r.Read())
						{
							// ID
							if (r["ID"] != DBNull.Value)
							{
								oTouchTime.ID = Convert.ToInt32(r["ID"]);
							}
							// Time
							if (r["Time"] != DBNull.Value)
							{
								oTouchTime.Time = Convert.ToInt32(r["Time"]);
							}
						}
					}
				}
				return oTouchTime;
			});
		}

		/// <summary>
		/// Gets all TouchTime Objects currently available in the database
		/// </summary>		
		/// <returns>A list of TouchTime Objects</returns>
		public override TouchTimeList GetAllTouchTimes(int licenseID)
		{
			// The list is built per attempt, so a retry cannot add duplicate entries.
			return m_oRetry.ExecuteWithRetry<TouchTimeList>(conn =>
			{
				TouchTimeList oTouchTimeList = new TouchTimeList();
				using (SqlCommand c = new SqlCommand("GetAllTouchTimes", conn))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@LicenseID", licenseID);
					using (SqlDataReader r = c.ExecuteReader())
					{
						while(r.Read())
						{
							TouchTime oTouchTime = new TouchTime();
							// ID
							if (r["ID"] != DBNull.Value)
							{
								oTouchTime.ID = Convert.ToInt32(r["ID"]);
							}
							// Time
							if (r["Time"] != DBNull.Value)
							{
								oTouchTime.Time = Convert.ToInt32(r["Time"]);
							}
							oTouchTimeList.Add(oTouchTime);
						}
					}
				}
				return oTouchTimeList;
			});
		}

		/// <summary>
		/// Updates the TouchTime based on the given ID
		/// </summary>
		/// <param name="ID">The ID of the touch time to update</param>
		/// <param name="Time">The duration of the touch time</param>
		public override int UpdateTouchTime(int ID, int Time, int licenseID)
		{
			// Insert and update both go through AddEditTouchTime. The procedure's scalar result is
			// returned as the ID. A null result converts to 0, and a DBNull result makes
			// Convert.ToInt32 throw.
			return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
			{
				int iID = 0;
				using (SqlCommand c = new SqlCommand("AddEditTouchTime", conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", ID);
					c.Parameters.AddWithValue("@Time", Time);
					c.Parameters.AddWithValue("@LicenseID", licenseID);
					iID = Convert.ToInt32(c.ExecuteScalar());
				}
				// The user's last-server-update mark is written in the same transaction as the
				// edit, so both commit or roll back together.
				UpdateUsersLastServerUpdate(conn, false, trans);
				return iID;
			});

		}

		/// <summary>
		/// Deletes the touch time based on the given ID
		/// </summary>
		/// <param name="ID">The ID of the touch time to delete</param>
		public override void DeleteTouchTime(TouchTimesContext eContext, int ID)
		{
			// Each context has its own delete procedure. The relationship rows referencing the ID
			// are removed first, through the column that matches the context.
			string sCommand = null;
			switch (eContext)
			{
				case TouchTimesContext.TouchTimes:
					// TouchTime relationship records need to be deleted first
					DeleteTouchTimeRelationships(0, 0, 0, ID);
					sCommand = "DeleteTouchTime";
					break;
				case TouchTimesContext.TouchTimeServices:
					DeleteTouchTimeRelationships(0, ID, 0, 0);
					sCommand = "DeleteTouchTimeService";
					break;
				case TouchTimesContext.TouchTimeComponents:
					DeleteTouchTimeRelationships(ID, 0, 0, 0);
					sCommand = "DeleteTouchTimeComponent";
					break;
				case TouchTimesContext.TouchTimeProblems:
					DeleteTouchTimeRelationships(0, 0, ID, 0);
					sCommand = "DeleteTouchTimeProblem";
					break;
			}
			// A context with no case above deletes nothing, but its relationship rows are left
			// untouched because no case ran.
			if (string.IsNullOrEmpty(sCommand))
				return;

			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand(sCommand, conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", ID);
					c.ExecuteNonQuery();
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
			});

		}

		/// <summary>
		/// Gets the touch time data  based on the given ID
		/// </summary>
		/// <param name="ID">The ID of the touch time data  to retrieve</param>
		/// <returns>A TouchTimeData Object based on the given ID</returns>
		public override TouchTimeData GetTouchTimeData(int ID, TouchTimesContext eContext)
		{
			return m_oRetry.ExecuteWithRetry<TouchTimeData>(conn =>
			{
				// General has no case here, so it returns an empty TouchTimeData without querying
				// the database.
				TouchTimeData oTouchTimeData = new TouchTimeData();
				string sCommand = null;
				switch (eContext)
				{
					case TouchTimesContext.TouchTimeServices:
						sCommand = "GetTouchTimeService";
						break;
					case TouchTimesContext.TouchTimeComponents:
						sCommand = "GetTouchTimeComponent";
						break;
					case TouchTimesContext.TouchTimeProblems:
						sCommand = "GetTouchTimeProblem";
						break;
				}

				// With no procedure selected, the caller receives defaults (ID 0, null strings)
				// rather than an exception.
				if (string.IsNullOrEmpty(sCommand)) return oTouchTimeData;

				using (SqlCommand c = new SqlCommand(sCommand, conn))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", ID);
					using (SqlDataReader r = c.ExecuteReader())
					{
						if (r.Read())
						{
							// ID
							if (r["ID"] != DBNull.Value)
							{
								oTouchTimeData.ID = Convert.ToInt32(r["ID"]);
							}
							// Code
							if (r["Code"] != DBNull.Value)
							{
								oTouchTimeData.Code = Convert.ToString(r["Code"]);
							}
							// Name
							if (r["Name"] != DBNull.Value)
							{
								oTouchTimeData.Name = Convert.ToString(r["Name"]);
							}
							// Description
							if (r["Description"] != DBNull.Value)
							{
								oTouchTimeData.Description = Convert.ToString(r["Description"]);
							}
						}
					}
				}
				return oTouchTimeData;
			});
		}

        /// <summary>
        /// These relationship lookups are delegated to m_oResourceSchedulingDataAccess and do not
        /// use this class's retry wrapper.
        /// </summary>
        public override List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
        {
            return m_oResourceSchedulingDataAccess.GetTouchTimeServiceRelationships(problemID, componentID);
        }

		public override List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
        {
            return m_oResourceSchedulingDataAccess.GetTouchTimeProblemRelationships(serviceID, componentID);
        }

		public override List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
        {
            return m_oResourceSchedulingDataAccess.GetTouchTimeComponentRelationships(serviceID, problemID);
        }

		/// <summary>
		/// Gets all TouchTimeData Objects currently available in the database
		/// </summary>		
		/// <returns>A list of TouchTimeData Objects</returns>
		public override TouchTimeDataList GetAllTouchTimeData(TouchTimesContext eContext, int licenseID)
		{
			return m_oRetry.ExecuteWithRetry<TouchTimeDataList>(conn =>
			{
				TouchTimeDataList oTouchTimeDataList = new TouchTimeDataList();
				string sCommand = null;
				switch (eContext)
				{
					case TouchTimesContext.TouchTimeServices:
						sCommand = "GetAllTouchTimeServices";
						break;
					case TouchTimesContext.TouchTimeComponents:
						sCommand = "GetAllTouchTimeComponents";
						break;
					case TouchTimesContext.TouchTimeProblems:
						sCommand = "GetAllTouchTimeProblems";
						break;
				}

				// An unhandled context, including General, returns an empty list.
				if (string.IsNullOrEmpty(sCommand)) return oTouchTimeDataList;

				using (SqlCommand c = new SqlCommand(sCommand, conn))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@LicenseID", licenseID);
					using (SqlDataReader r = c.ExecuteReader())
					{
						while(r.Read())
						{
							TouchTimeData oTouchTimeData = new TouchTimeData();
							// ID
							if (r["ID"] != DBNull.Value)
							{
								oTouchTimeData.ID = Convert.ToInt32(r["ID"]);
							}
							// Code
							if (r["Code"] != DBNull.Value)
							{
								oTouchTimeData.Code = Convert.ToString(r["Code"]);
							}
							// Name
							if (r["Name"] != DBNull.Value)
							{
								oTouchTimeData.Name = Convert.ToString(r["Name"]);
							}
							// Description
							if (r["Description"] != DBNull.Value)
							{
								oTouchTimeData.Description = Convert.ToString(r["Description"]);
							}
							oTouchTimeDataList.Add(oTouchTimeData);
						}
					}
				}
				return oTouchTimeDataList;
			});
		}

		/// <summary>
		/// Updates the TouchTimeData based on the given ID
		/// </summary>
		/// <param name="ID">The ID of the touch time data to update</param>
		/// <param name="Code">The code to be reference the touch time data</param>
		/// <param name="Name">The name to identify the touch time data</param>
		/// <param name="Description">The description for describing the touch time data.</param>
		public override int UpdateTouchTimeData(TouchTimesContext eContext, int ID, string Code, string Name, string Description, int licenseID)
		{
			// The ID is passed straight through to the AddEdit procedure, and its scalar result is
			// returned. An unhandled context returns 0 without touching the database.
			return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
			{
				int iID = 0;
				string sCommand = null;
				switch (eContext)
				{
					case TouchTimesContext.TouchTimeServices:
						sCommand = "AddEditTouchTimeService";
						break;
					case TouchTimesContext.TouchTimeComponents:
						sCommand = "AddEditTouchTimeComponent";
						break;
					case TouchTimesContext.TouchTimeProblems:
						sCommand = "AddEditTouchTimeProblem";
						break;
				}
				if (string.IsNullOrEmpty(sCommand))
					return iID;

				using (SqlCommand c = new SqlCommand(sCommand, conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@ID", ID);
					c.Parameters.AddWithValue("@Code", Code);
					c.Parameters.AddWithValue("@Name", Name);
					// Description is left out when it is null or empty. The procedure must
					// therefore declare a default for @Description, or SQL Server rejects the
					// call.
					if (!string.IsNullOrEmpty(Description))
					{
						c.Parameters.AddWithValue("@Description", Description);
					}
					c.Parameters.AddWithValue("@LicenseID", licenseID);
					iID = Convert.ToInt32(c.ExecuteScalar());
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
				return iID;
			});
        }

		/// <summary>
		/// Gets whether or not a specified touch time element is currently in use
		/// </summary>
		/// <param name="eContext">The context (service/component/problem) being considered</param>
		/// <param name="ID">The ID to check</param>
		/// <returns>Whether or not the given element ID is in use</returns>
		public override bool TouchTimeInUse(TouchTimesContext eContext, int ID)
		{
			// An unhandled context reports false, meaning "not in use".
			bool bInUse = false;
			switch (eContext)
			{
				case TouchTimesContext.TouchTimeServices:
					// TouchTimeRelationship table stores ComponentID, ServiceID, ProblemID, and TouchTimeID
					bInUse = TouchTimeDataInUse(0, ID, 0);
					break;
				case TouchTimesContext.TouchTimeComponents:
					bInUse = TouchTimeDataInUse(ID, 0, 0);
					break;
				case TouchTimesContext.TouchTimeProblems:
					bInUse = TouchTimeDataInUse(0, 0, ID);
					break;
				case TouchTimesContext.TouchTimes:
					// For General, the touch time counts as in use if any of its relationship
					// combinations still has assigned data. The loop checks bInUse at the top, so
					// it stops after the first hit.
					TouchTimeRelationshipList lRelationships = GetTouchTimeRelationships(0, 0, 0, ID);
					foreach (TouchTimeRelationship hRelationship in lRelationships)
					{
						if (bInUse)
							break;
						bInUse = TouchTimeDataInUse(hRelationship.ComponentID, hRelationship.ServiceID, hRelationship.ProblemID);
					}
					break;
			}
			return bInUse;
		}

		/// <summary>
		/// Searches for currently assigned touch time data for a specified component, service, or problem
		/// </summary>
		/// <param name="ComponentID">Component ID to search for</param>
		/// <param name="ServiceID">Service ID to search for</param>
		/// <param name="ProblemID">Problem ID to search for</param>
		/// <returns>Whether or not touch time data exists at a given component/service/problem combination</returns>
		public override bool TouchTimeDataInUse(int ComponentID, int ServiceID, int ProblemID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
				bool bInUse = false;
				using (SqlCommand c = new SqlCommand("TouchTimeDataInUse", conn))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					// Only positive IDs are sent. A 0 means "no value for this key", as in the
					// calls from TouchTimeInUse.
					if (ComponentID > 0)
						c.Parameters.AddWithValue("@ComponentID", ComponentID);
					if (ServiceID > 0)
						c.Parameters.AddWithValue("@ServiceID", ServiceID);
					if (ProblemID > 0)
						c.Parameters.AddWithValue("@ProblemID", ProblemID);

					object oExecute = c.ExecuteScalar();

					// Equals(1) compares against a boxed Int32. Only an int result of 1 counts as
					// in use. A bit (true), a bigint 1, null, or any other value gives false.
					if (oExecute != null && oExecute.Equals(1))
					{
						bInUse = true;
					}
				}
				return bInUse;
			});
		}

		/// <summary>
		/// Searches for touch time relationships
		/// </summary>
		/// <param name="ComponentID">Component ID to search for</param>
		/// <param name="ServiceID">Service ID to search for</param>
		/// <param name="ProblemID">Problem ID to search for</param>
		/// <param name="TouchTimeID">Touch Time ID to search for</param>
		/// <returns> A List of TouchTime Relationships</returns>
		public override TouchTimeRelationshipList GetTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			return m_oRetry.ExecuteWithRetry<TouchTimeRelationshipList>(conn =>
			{
				TouchTimeRelationshipList oRelationshipList = new TouchTimeRelationshipList();
				using (SqlCommand c = new SqlCommand("GetTouchTimeRelationships", conn))
				{
					c.CommandType = CommandType.StoredProcedure;
					c.CommandTimeout = CommandTimeOut;
					// As with TouchTimeDataInUse, keys of 0 or less are left out of the parameter
					// list.
					if (ComponentID > 0)
						c.Parameters.AddWithValue("@ComponentID", ComponentID);
					if (ServiceID > 0)
						c.Parameters.AddWithValue("@ServiceID", ServiceID);
					if (ProblemID > 0)
						c.Parameters.AddWithValue("@ProblemID", ProblemID);
					if (TouchTimeID > 0)
						c.Parameters.AddWithValue("@TouchTimeID", TouchTimeID);

					using (SqlDataReader r = c.ExecuteReader())
					{
						while (r.Read())
						{
							TouchTimeRelationship tProblem = new TouchTimeRelationship();
							// The four ID columns are converted without DBNull checks, so a NULL
							// in any of them makes Convert.ToInt32 throw.
							tProblem.ComponentID = Convert.ToInt32(r["TouchTimeComponentID"]);
							tProblem.ServiceID = Convert.ToInt32(r["TouchTimeServiceID"]);
							tProblem.ProblemID = Convert.ToInt32(r["TouchTimeProblemID"]);
							tProblem.TouchTimeID = Convert.ToInt32(r["TouchTimeID"]);
							oRelationshipList.Add(tProblem);
						}
					}
				}
				return oRelationshipList;
			});
		}

		/// <summary>
		/// Updates a touch time relationship
		/// </summary>
		/// <param name="ComponentID">Component ID to update</param>
		/// <param name="ServiceID">Service ID to update</param>
		/// <param name="ProblemID">Problem ID to update</param>
		/// <param name="TouchTimeID">Touch Time ID to update</param>
		public override void UpdateTouchTimeRelationship(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("AddEditTouchTimeRelationship", conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					// Unlike the search and delete methods, all four IDs are always sent here,
					// including zeros.
					c.Parameters.AddWithValue("@ComponentID", ComponentID);
					c.Parameters.AddWithValue("@ServiceID", ServiceID);
					c.Parameters.AddWithValue("@ProblemID", ProblemID);
					c.Parameters.AddWithValue("@TouchTimeID", TouchTimeID);
					c.ExecuteNonQuery();
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
			});
		}

		/// <summary>
		/// Deletes a touch time relationship pair
		/// </summary>
		/// <param name="ComponentID">Component ID to delete</param>
		/// <param name="ServiceID">Service ID to delete</param>
		/// <param name="ProblemID">Problem ID to delete</param>
		/// <param name="TouchTimeID">Touch Time ID to delete</param>
		public override void DeleteTouchTimeRelationships(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("DeleteTouchTimeRelationships", conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					// Keys of 0 or less are left out. With all four at 0, the procedure receives
					// only its defaults.
					if (ComponentID > 0)
						c.Parameters.AddWithValue("@ComponentID", ComponentID);
					if (ServiceID > 0)
						c.Parameters.AddWithValue("@ServiceID", ServiceID);
					if (ProblemID > 0)
						c.Parameters.AddWithValue("@ProblemID", ProblemID);
					if (TouchTimeID > 0)
						c.Parameters.AddWithValue("@TouchTimeID", TouchTimeID);
					c.ExecuteNonQuery();
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
			});
		}

		/// <summary>
		/// Gets all TouchTimePricing Objects currently available in the database
		/// </summary>		
		/// <returns>A list of TouchTimePricing Objects</returns>
		public override TouchTimePricingList GetTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
		{
			return m_oRetry.ExecuteWithRetry<TouchTimePricingList>(conn =>
			{
				TouchTimePricingList oTouchTimePricingList = new TouchTimePricingList();
				using (SqlCommand c = new SqlCommand("GetTouchTimePricing", conn))
				{
					c.CommandType = CommandType.StoredProcedure;
					c.CommandTimeout = CommandTimeOut;
					// A null CrewSize or RateType is left out, so that criterion is not sent to
					// the procedure.
					if (CrewSize.HasValue)
						c.Parameters.AddWithValue("@CrewSize", CrewSize);
					if (RateType.HasValue)
						c.Parameters.AddWithValue("@Type", RateType);
					c.Parameters.AddWithValue("@LicenseID", licenseID);
					using (SqlDataReader r = c.ExecuteReader())
					{
						while (r.Read())
						{
							TouchTimePricing oTouchTimePricing = new TouchTimePricing();
							oTouchTimePricing.CrewSize = Convert.ToInt32(r["CrewSize"]);
							// The stored Type integer is cast to TouchTimeRateType without
							// checking the value, so an unknown number becomes an unnamed enum
							// value.
							oTouchTimePricing.RateType = (TouchTimeRateType)Convert.ToInt32(r["Type"]);
							oTouchTimePricing.Rate = (float)Convert.ToSingle(r["Rate"]);
							oTouchTimePricing.Interval = Convert.ToInt32(r["Interval"]);
							// MinChargeFactor and MinChargeCutoff may be NULL. When they are, the
							// default value is kept.
							if (r["MinChargeFactor"] != DBNull.Value)
								oTouchTimePricing.MinChargeFactor = Convert.ToInt32(r["MinChargeFactor"]);
							if (r["MinChargeCutoff"] != DBNull.Value)
								oTouchTimePricing.MinChargeCutoff = Convert.ToInt32(r["MinChargeCutoff"]);

							oTouchTimePricingList.Add(oTouchTimePricing);
						}
					}
				}
				return oTouchTimePricingList;
			});
		}

		/// <summary>
		/// Updates the TouchTimePricing based on the given CrewSize, RateType, and Rate 
		/// </summary>
		/// <param name="TTPricing">The pricing holding the crew size, rate type and rate</param>
		public override void UpdateTouchTimePricing(TouchTimePricing TTPricing, int licenseID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("AddEditTouchTimePricing", conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					c.Parameters.AddWithValue("@CrewSize", TTPricing.CrewSize);
					c.Parameters.AddWithValue("@Type", (int)TTPricing.RateType);
					c.Parameters.AddWithValue("@Rate", TTPricing.Rate);
					c.Parameters.AddWithValue("@Interval", TTPricing.Interval);
					// A factor or cutoff of 0 or less is not sent. This mirrors the read side,
					// where an unset value comes back as the default.
					if (TTPricing.MinChargeFactor > 0)
						c.Parameters.AddWithValue("@MinChargeFactor", TTPricing.MinChargeFactor);
					if (TTPricing.MinChargeCutoff > 0)
						c.Parameters.AddWithValue("@MinChargeCutoff", TTPricing.MinChargeCutoff);
					c.Parameters.AddWithValue("@LicenseID", licenseID);

					c.ExecuteNonQuery();
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
			});
		}

		/// <summary>
		/// Deletes the TouchTimePricing based on the given CrewSize and RateType 
		/// </summary>
		/// <param name="CrewSize">The Crew Size</param>
		/// <param name="RateType">The rate type</param>
		public override void DeleteTouchTimePricing(int? CrewSize, int? RateType, int licenseID)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand c = new SqlCommand("DeleteTouchTimePricing", conn, trans))
				{
					c.CommandTimeout = CommandTimeOut;
					c.CommandType = CommandType.StoredProcedure;
					// A null CrewSize or RateType is left out, so that criterion is not sent to
					// the procedure. LicenseID is always sent.
					if (CrewSize.HasValue)
						c.Parameters.AddWithValue("@CrewSize", CrewSize);
					if (RateType.HasValue)
						c.Parameters.AddWithValue("@Type", RateType);
					c.Parameters.AddWithValue("@LicenseID", licenseID);

					c.ExecuteNonQuery();
				}
				UpdateUsersLastServerUpdate(conn, false, trans);
			});
		}
		#endregion

		/// <summary>
		/// Loads every touch time for the quote in one query instead of one query per line item.
		/// All rows are buffered before the reader closes. A row whose LineItemID is not in
		/// childLineMapping is skipped.
		/// </summary>
		private void LoadQuoteLineItemTouchTimes(SqlConnection conn, Guid QuoteID, Dictionary<Guid, LineItemMetaData> childLineMapping)
		{
			List<Tuple<Guid, LineItemTouchTime>> loadedLineItemTouchTimes = new List<Tuple<Guid, LineItemTouchTime>>();

			using (SqlCommand cmd = conn.CreateCommand())
			{
				// LINE_ITEM_TOUCH_TIMES_COLUMNS is a format string whose placeholder takes a
				// column prefix. "LITT." is used here because the query joins tables. LineItemID
				// is appended last so it can be read by name.
				cmd.CommandText = $"SELECT {String.Format(LINE_ITEM_TOUCH_TIMES_COLUMNS, "LITT.")},LITT.LineItemID FROM LineItemTouchTimes LITT INNER JOIN LineItems LI ON LITT.LineItemID = LI.LineItemID " +
					$"INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
				cmd.CommandTimeout = CommandTimeOut;
				cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
				using (SqlDataReader reader = cmd.ExecuteReader())
				{
					while (reader.Read())
					{
						Guid LineItemID = (Guid)reader["LineItemID"];
						loadedLineItemTouchTimes.Add(new Tuple<Guid, LineItemTouchTime>(LineItemID, ReadLineItemTouchTime(reader, LineItemID)));
					}
				}
			}
			// Touch times are attached only after the reader has been disposed, so the connection
			// is free before any other work is done on it.
			foreach (var tuple in loadedLineItemTouchTimes)
			{
				if (childLineMapping.TryGetValue(tuple.Item1, out LineItemMetaData metaData))
				{
					metaData.LineItemObject.TouchTimes.Add(tuple.Item2);
				}
			}
		}

		private void LoadLineItemTouchTimes(Quotation.clsLineItem oLI, SqlConnection pplusConn)
		{
			// This is the single-table form, so an empty prefix is passed for the column list.
			using (SqlCommand cmdTouchTimes = new SqlCommand($"SELECT {String.Format(LINE_ITEM_TOUCH_TIMES_COLUMNS, string.Empty)} FROM LineItemTouchTimes WHERE LineItemID = @LineItemID", pplusConn))
			{
				cmdTouchTimes.CommandTimeout = CommandTimeOut;
				cmdTouchTimes.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
				using (SqlDataReader rTouchTime = cmdTouchTimes.ExecuteReader())
				{
					while (rTouchTime.Read())
					{
						oLI.TouchTimes.Add(ReadLineItemTouchTime(rTouchTime, oLI.LineItemID));
					}
				}
			}
		}
	}
}
