/*
 * Reads and writes several kinds of SQL Server data: message-of-the-day links to applications,
 * deferred-conversion status, client shipping-day flags, job site rows and PK test groups. Most
 * public methods run their SQL inside m_oRetry.ExecuteWithRetry, which hands the lambda a
 * connection and, in the two-argument form, a transaction. Private helpers take that connection
 * and transaction as parameters so their statements join the caller's unit of work. The
 * message-of-the-day methods also serialize on m_oLockObject. GetPKTestGroup(name, client)
 * resolves an ID first and then loads the group by that ID, and AddPKTestGroup reads the new
 * identity on the same connection right after its insert.
 */
using ZALDETIA.IDataAccess;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;
using System.Net.Http;
using System.Security.AccessControl;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using Microsoft.SqlServer.Server;
using Microsoft.Win32;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
		#region MessageOfTheDay
		/// <summary>
		/// Loads the whole MessageOfTheDayToApplications table into a map of message ID to
		/// (application ID to name), then refreshes each passed-in message that has rows. Messages
		/// with no rows keep whatever mapping they already had. A null MessageID or ApplicationID
		/// becomes Guid.Empty and a null Name becomes an empty string, so such rows group under
		/// Guid.Empty.
		/// </summary>
		public override void GetMessageOfTheDayToApplications(clsMessageOfTheDayList MOTDList) 
		{
			
			// The lock is held for the whole retry call, including any repeated attempts.
			lock (m_oLockObject)
			{
				m_oRetry.ExecuteWithRetry(conn =>
				{
					// Created inside the lambda so every retry attempt starts from an empty map.
					Dictionary<Guid, Dictionary<Guid, string>> MOTDAppDictionary = new Dictionary<Guid, Dictionary<Guid, string>>();
					using (SqlCommand command = new SqlCommand("SELECT * FROM MessageOfTheDayToApplications", conn))
					{
						command.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
						command.CommandType = CommandType.Text;
						using (SqlDataReader reader = command.ExecuteReader())
						{
							while (reader.Read())
							{
								Guid msgID = Guid.Empty;
								Guid appID = Guid.Empty;
								string name = string.Empty;
								if (reader["MessageID"] != DBNull.Value) { msgID = new Guid(reader["MessageID"].ToString()); }
								if (reader["ApplicationID"] != DBNull.Value) { appID = new Guid(reader["ApplicationID"].ToString()); }
								if (reader["Name"] != DBNull.Value) { name = reader["Name"].ToString(); }
								// For a duplicate message/application pair, the first name read
								// wins and later ones are ignored.
								if (!MOTDAppDictionary.ContainsKey(msgID)) { MOTDAppDictionary.Add(msgID, new Dictionary<Guid, string>()); }
								if (!MOTDAppDictionary[msgID].ContainsKey(appID)) { MOTDAppDictionary[msgID].Add(appID, name); }

							}
						}
					}
					// If either side is empty, no message object is touched.
					if (MOTDList.Count > 0 && MOTDAppDictionary.Count > 0)
					{   // Update Applications with newest MessageOfTheDay info
						foreach (clsMessageOfTheDay MOTD in MOTDList)
						{
							if (MOTDAppDictionary.ContainsKey(MOTD.ID))
							{
								// Each message ends up with exactly one entry, keyed by its own
								// ID. Clearing first keeps the Add from colliding with an entry
								// already stored under that ID.
								MOTD.MessagesToApplications.Clear();
								MOTD.MessagesToApplications.Add(MOTD.ID, MOTDAppDictionary[MOTD.ID]);
							}
						}
					}
				});
			}
		}
		/// <summary>
		/// Only inserts link rows and never updates or removes them. The adapter loads the whole
		/// table, new rows are appended for every application link of every message, and Update
		/// sends just the added rows. It runs on the caller's connection and transaction. As a side
		/// effect, any message lacking an entry under its own ID gets an empty inner dictionary
		/// added.
		/// </summary>
		private void FillMessageOfTheDayToApplications(clsMessageOfTheDayList messages, SqlConnection conn, SqlTransaction trans)
		{
			lock (m_oLockObject)
			{
				if (messages.Count > 0)
				{
					using (SqlCommand command = new SqlCommand("SELECT * FROM MessageofTheDayToApplications", conn, trans))
					{
						using (SqlDataAdapter adapter = new SqlDataAdapter(command))
						{
							command.CommandType = CommandType.Text;
							// The builder hooks itself to the adapter when it is constructed, so
							// its generated INSERT is used by adapter.Update even though the
							// instance is not kept.
							new SqlCommandBuilder(adapter);
							// Brings key information into the schema, which the command builder
							// needs to generate commands.
							adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
							using (DataSet ds = new DataSet())
							{
								adapter.Fill(ds, "MessageOfTheDayToApplications");
								// Worked example: 5 rows loaded, then messages with 2 and 0 links
								// add 2, giving 7 > 5, so Update runs. With no links at all the
								// count stays 5 and the database is not touched.
								int originalRowCount = ds.Tables[0].Rows.Count;
								foreach (clsMessageOfTheDay MOTD in messages)
								{
									if (!MOTD.MessagesToApplications.ContainsKey(MOTD.ID)) { MOTD.MessagesToApplications.Add(MOTD.ID, new Dictionary<Guid, string>()); }
									foreach (KeyValuePair<Guid, string> kvp in MOTD.MessagesToApplications[MOTD.ID])
									{
										DataRow newrow = ds.Tables[0].NewRow();
										newrow["MessageID"] = MOTD.ID;
										newrow["ApplicationID"] = kvp.Key.ToString();
										newrow["Name"] = kvp.Value;
										ds.Tables[0].Rows.Add(newrow);
									}
								}
								if (ds.Tables[0].Rows.Count > originalRowCount) { adapter.Update(ds, "MessageOfTheDayToApplications"); }
							}
						}
					}
				}
			}
		}
		/// <summary>
		/// Removes every application link of one message, inside the caller's transaction.
		/// </summary>
		private void DeleteMessageOfTheDayToApplications(Guid MessageOfTheDayID, SqlConnection conn, SqlTransaction trans)
		{
			lock (m_oLockObject)
			{
				using (SqlCommand command = new SqlCommand("DELETE FROM MessageOfTheDayToApplications WHERE MessageID = '" + MessageOfTheDayID.ToString() + "'", conn, trans))
				{
					command.ExecuteNonQuery();
				}
			}
		}
		/// <summary>
		/// Deletes the message row, then its brand associations, then its application links. All
		/// three statements run on the connection and transaction the retry helper supplies.
		/// </summary>
		public override void DeleteMessageOfTheDay(Guid MessageID)
		{
			lock (m_oLockObject)
			{
				m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
				{
					using (SqlCommand command = new SqlCommand("DELETE FROM MessageOfTheDay WHERE ID = '" + MessageID.ToString() + "'", conn, trans))
					{
						command.ExecuteNonQuery();
					}

					DeleteMOTDToBrandsAssociations (MessageID, conn, trans);
					this.DeleteMessageOfTheDayToApplications(MessageID, conn, trans);
				});
			}
		}

		/// <summary>
		/// Has no WHERE clause, so every user row gets stamped with the database server's current
		/// time, not the client's.
		/// </summary>
		public override void UpdateLastMsgOfTheDayUpdated()
		{
			lock (m_oLockObject)
			{
				m_oRetry.ExecuteWithRetry((SqlConnection conn, SqlTransaction trans) =>
				{
					using (SqlCommand command = new SqlCommand("UPDATE Users SET LastMsgOfTheDayUpdated = GetDate()", conn, trans))
					{
						command.ExecuteNonQuery();
					}
				});
				return;
			}
		}
		#endregion

		#region Misc

		/// <summary>
		/// Answers from the cached m_lDeferredConversionData list when one is loaded. An ID not in
		/// the list, or an entry whose Completed flag is false, gives false. Without a cache it
		/// queries through the overload below inside a retry.
		/// </summary>
		public override bool HasDeferredConversionCompleted(DeferredConversion deferredConversion)
		{
			if (m_lDeferredConversionData != null)
			{
				DeferredConversionData dc = m_lDeferredConversionData.FirstOrDefault(deferredConversionData => deferredConversionData.ID == (int)deferredConversion);
				return dc != null && dc.Completed;
			}
			else
			{
				return m_oRetry.ExecuteWithRetry<bool>((SqlConnection conn, SqlTransaction trans) => HasDeferredConversionCompleted(deferredConversion, conn, trans));
			}
		}

		/// <summary>
		/// Runs on the caller's connection and transaction. It returns false when
		/// GetDeferredConversionData has no entry whose ID equals the enum's integer value.
		/// </summary>
		internal bool HasDeferredConversionCompleted(DeferredConversion deferredConversion, SqlConnection pplusConn, SqlTransaction trans)
		{
			bool completed = false;
			DeferredConversionData dcData = GetDeferredConversionData(pplusConn, trans).FirstOrDefault(deferredConversionData => deferredConversionData.ID == (int)deferredConversion);
			if (dcData != null)
				completed = dcData.Completed;
			return completed;
		}

		#endregion

		#region Shipping Address For Client
		/// <summary>
		/// True only when a ClientsShipAddresses row with this id exists and at least one of its
		/// seven day flags equals 1. A missing row and a row with no flags both give false.
		/// </summary>
		public override bool HasShippingDay(Guid ShippingID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn=>
			{
				using (SqlCommand command = new SqlCommand("select id from ClientsShipAddresses where (ShipMonday = 1 or ShipTuesday = 1 or ShipWenesday = 1 or ShipThursday = 1 or ShipFriday = 1 or ShipSaturday = 1 or ShipSunday = 1) and id = '" + ShippingID.ToString() + "'", conn))
				{
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if(reader.Read())
							return true;
					}
				}
				return false;
			});
		}
		/// <summary>
		/// Returns the first flagged day in Monday-to-Sunday order; for example, Tuesday and Friday
		/// both set gives Tuesday. When no row matches, the result stays Monday, which cannot be
		/// told apart from a real Monday flag, so HasShippingDay is the way to check that a day
		/// exists.
		/// </summary>
		public override DayOfWeek GetShipDay(Guid ShippingID)
		{
			return m_oRetry.ExecuteWithRetry<DayOfWeek>(conn => 
			{
				DayOfWeek DayToDeliver = DayOfWeek.Monday;
				using (SqlCommand command = new SqlCommand("select ShipMonday, ShipTuesday, ShipWenesday, ShipThursday, ShipFriday, ShipSaturday, ShipSunday from ClientsShipAddresses where (ShipMonday = 1 or ShipTuesday = 1 or ShipWenesday = 1 or ShipThursday = 1 or ShipFriday = 1 or ShipSaturday = 1 or ShipSunday = 1) and id = '" + ShippingID.ToString() + "'", conn))
				{
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							// Ordinals follow the select list: 0 is ShipMonday through 6 is
							// ShipSunday. A null flag counts as not set.
							if (!reader.IsDBNull(0) && reader.GetInt32(0) == 1)
								DayToDeliver = DayOfWeek.Monday;
							else if (!reader.IsDBNull(1) && reader.GetInt32(1) == 1)
								DayToDeliver = DayOfWeek.Tuesday;
							else if (!reader.IsDBNull(2) && reader.GetInt32(2) == 1)
								DayToDeliver = DayOfWeek.Wednesday;
							else if (!reader.IsDBNull(3) && reader.GetInt32(3) == 1)
								DayToDeliver = DayOfWeek.Thursday;
							else if (!reader.IsDBNull(4) && reader.GetInt32(4) == 1)
								DayToDeliver = DayOfWeek.Friday;
							else if (!reader.IsDBNull(5) && reader.GetInt32(5) == 1)
								DayToDeliver = DayOfWeek.Saturday;
							else if (!reader.IsDBNull(6) && reader.GetInt32(6) == 1)
								DayToDeliver = DayOfWeek.Sunday;
						}
					}
				}
				return DayToDeliver;
			});
		}
		#endregion
		#region Jobsites

		/// <summary>
		/// Maps the reader's current row onto a new JobSite. JobSiteID is cast directly, so that
		/// column must be a non-null uniqueidentifier. IntegrationID goes through Convert.ToString
		/// with no null check, which turns DBNull into an empty string. Every other null column
		/// leaves the JobSite property at its default.
		/// </summary>
		private JobSite FillJobSite(SqlDataReader dr)
		{
			JobSite site = new JobSite();

			site.JobSiteID = (Guid)dr["JobSiteID"];
			site.IntegrationID = Convert.ToString(dr["IntegrationID"]);
			if (dr["IntegrationID2"] != DBNull.Value) { site.IntegrationID2 = Convert.ToString(dr["IntegrationID2"]); }
			if (dr["IntegrationID3"] != DBNull.Value) { site.IntegrationID3 = Convert.ToString(dr["IntegrationID3"]); }
			if (dr["Description"] != DBNull.Value) { site.Description = Convert.ToString(dr["Description"]); }
			if (dr["Address1"] != DBNull.Value) { site.Address1 = Convert.ToString(dr["Address1"]); }
			if (dr["Address2"] != DBNull.Value) { site.Address2 = Convert.ToString(dr["Address2"]); }
			if (dr["Address3"] != DBNull.Value) { site.Address3 = Convert.ToString(dr["Address3"]); }
			if (dr["Notes"] != DBNull.Value) { site.Notes = Convert.ToString(dr["Notes"]); }
			if (dr["City"] != DBNull.Value) { site.City = Convert.ToString(dr["City"]); }
			if (dr["State"] != DBNull.Value) { site.State = Convert.ToString(dr["State"]); }
			if (dr["Zip"] != DBNull.Value) { site.Zip = Convert.ToString(dr["Zip"]); }

			if (dr["ProjectID"] != DBNull.Value) { site.ProjectID = Convert.ToString(dr["ProjectID"]); }
			if (dr["LotNumber"] != DBNull.Value) { site.LotNumber = Convert.ToString(dr["LotNumber"]); }
			if (dr["Building"] != DBNull.Value) { site.Building = Convert.ToString(dr["Building"]); }
			if (dr["HouseType"] != DBNull.Value) { site.HouseType = Convert.ToString(dr["HouseType"]); }
			if (dr["JurisdictionCode"] != DBNull.Value) { site.JurisdictionCode = Convert.ToString(dr["JurisdictionCode"]); }
			if (dr["PermitNumber"] != DBNull.Value) { site.PermitNumber = Convert.ToString(dr["PermitNumber"]); }
			// The value is unboxed to int before the enum cast, so the column must come back as an
			// int; NoticeStatusCode below follows the same rule.
			if (dr["Status"] != DBNull.Value) { site.Status = (JobStatusTypes)(int)dr["Status"]; }
			if (dr["CreationDate"] != DBNull.Value) { site.CreationDate = Convert.ToDateTime(dr["CreationDate"]); }
			if (dr["FirstShipmentDate"] != DBNull.Value) { site.FirstShipmentDate = Convert.ToDateTime(dr["FirstShipmentDate"]); }
			if (dr["LastShipmentDate"] != DBNull.Value) { site.LastShipmentDate = Convert.ToDateTime(dr["LastShipmentDate"]); }
			if (dr["AgentCode"] != DBNull.Value) { site.AgentCode = Convert.ToString(dr["AgentCode"]); }
			if (dr["AgentName"] != DBNull.Value) { site.AgentName = Convert.ToString(dr["AgentName"]); }
			if (dr["GeneralContractor"] != DBNull.Value) { site.GeneralContractor = Convert.ToString(dr["GeneralContractor"]); }
			if (dr["PropertyOwner"] != DBNull.Value) { site.PropertyOwner = Convert.ToString(dr["PropertyOwner"]); }
			if (dr["County"] != DBNull.Value) { site.County = Convert.ToString(dr["County"]); }
			if (dr["NoticeStatusCode"] != DBNull.Value) { site.NoticeStatusCode = (JobNoticeStatusTypes)(int)dr["NoticeStatusCode"]; }
			if (dr["NoticeNumber"] != DBNull.Value) { site.NoticeNumber = Convert.ToString(dr["NoticeNumber"]); }
			if (dr["NoticeDateSent"] != DBNull.Value) { site.NoticeDateSent = Convert.ToDateTime(dr["NoticeDateSent"]); }
			if (dr["NoticeDateReceived"] != DBNull.Value) { site.NoticeDateReceived = Convert.ToDateTime(dr["NoticeDateReceived"]); }
			if (dr["SalesTaxCode"] != DBNull.Value) { site.SalesTaxCode = Convert.ToString(dr["SalesTaxCode"]); }

			return site;
		}
		#endregion

		#region PKTestGroup
		/// <summary>
		/// Passes Guid.Empty for the user, which turns off the brand-based filter.
		/// </summary>
		public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID)
		{
			return GetAllPKTestGroups(clientID, busSegID, marketSegID, Guid.Empty);
		}
		/// <summary>
		/// A group is returned when its business and market segment are null or equal the
		/// arguments, and its client matches unless clientID is empty. With a user given, any group
		/// holding a test whose brand (null treated as 0) is outside that user's UsersToBrands is
		/// dropped. Example: a user with brands 1 and 2 sees a group whose tests use brand 1, but
		/// not one containing a brand-3 test.
		/// </summary>
		public override PKTestGroupList GetAllPKTestGroups(Guid clientID, int busSegID, string marketSegID, Guid userID)
		{
			return m_oRetry.ExecuteWithRetry<PKTestGroupList>(conn => 
			{
				PKTestGroupList groups = new PKTestGroupList();
				// The first six selected columns are in the order CreatePKTestGroupFromReader
				// reads by ordinal, so reordering them breaks the mapping.
				SqlCommand command = new SqlCommand(@"Select g.PKTestGroupID, g.ConfiguratorType, g.Name, g.ClientID, 
						g.Manufacturer, g.BusinessSegmentID, g.ConfiguratorClass, g.MarketSegmentID, g.PKTestGroupType 
						from PKTestGroup g
						where  (g.BusinessSegmentID IS NULL OR g.BusinessSegmentID = @BusSegID) 
							AND (g.MarketSegmentID IS NULL OR g.MarketSegmentID = @MarketSegID) 
							AND (@ClientID IS NULL OR g.ClientID = @ClientID)
							and (
							@UserID IS NULL OR 
							g.PKTestGroupID not  in
								(Select T.PKTestGroupID from PKTest t where ISNULL(t.BrandID,0) in
									(Select B.BrandID From Brands B where B.BrandID not in 
										(select UTB.BrandID from UsersToBrands utb where utb.UserID = @UserID)))
							)
						order by g.ClientID, g.Name", conn);

				// Guid.Empty is sent as NULL so that the "@UserID IS NULL" branch in the query is
				// true and the filter is skipped; @ClientID below works the same way.
				if (userID == Guid.Empty)
					command.Parameters.AddWithValue("@UserID", DBNull.Value);
				else
					command.Parameters.AddWithValue("@UserID", userID);


				if (clientID == Guid.Empty)
					command.Parameters.AddWithValue("@ClientID", DBNull.Value);
				else
					command.Parameters.AddWithValue("@ClientID", clientID);
				command.Parameters.AddWithValue("@BusSegID", busSegID);
				command.Parameters.AddWithValue("@MarketSegID", marketSegID);
				using (SqlDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						groups.Add(CreatePKTestGroupFromReader(reader));
					}
				}
				return groups;
			});
		}
		/// <summary>
		/// Ordinals 0 to 5 follow the select in GetAllPKTestGroups, and the remaining columns are
		/// read by name. ID, ConfiguratorType and Name are read without null checks, so those
		/// columns must be non-null.
		/// </summary>
		private PKTestGroup CreatePKTestGroupFromReader(SqlDataReader r)
		{
			PKTestGroup Group = new PKTestGroup();
			Group.PKTestGroupID = r.GetInt32(0);
			Group.ConfiguratorType = (ConfiguratorTypes)r.GetInt32(1);
			Group.Name = r.GetString(2);
			if (!r.IsDBNull(3)) { Group.ClientID = r.GetGuid(3); }
			if (!r.IsDBNull(4)) { Group.Manufacturer = r.GetBoolean(4); }
			if (!r.IsDBNull(5)) { Group.BusinessSegmentID = r.GetInt32(5); }
			if (r["MarketSegmentID"] != DBNull.Value) { Group.MarketSegmentID = r["MarketSegmentID"].ToString(); }
			// The boxed column value is unboxed straight to the enum, which works only when its
			// type matches the enum's underlying type.
			if (r["ConfiguratorClass"] != DBNull.Value) { Group.ConfiguratorClass = (ConfiguratorClasses)r["ConfiguratorClass"]; }
			if (r["PKTestGroupType"] != DBNull.Value) { Group.PKTestGroupType = (PKTestGroupTypes)Convert.ToInt32(r["PKTestGroupType"]); }
			return Group;
		}
		/// <summary>
		/// Two separate retried lookups. An unknown name yields ID 0, and GetPKTestGroup(0) then
		/// returns a default group unless a row with ID 0 exists.
		/// </summary>
		public override PKTestGroup GetPKTestGroup(string Name, Guid clientID)
		{
			return GetPKTestGroup(GetPKTestGroupID(Name, clientID));
		}
		/// <summary>
		/// Scopes the name to the client when clientID is non-empty. Otherwise it takes the first
		/// row with that name across all clients. Returns 0 when nothing matches.
		/// </summary>
		private int GetPKTestGroupID(string Name, Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry<int>(conn =>
			{
				string qry;
				if (clientID != Guid.Empty)
				{
					qry = "select PKTestGroupID from PKTestGroup where clientid = '" + clientID.ToString() + "' and Name = @Name";
				}
				else
				{
					qry = "select PKTestGroupID from PKTestGroup where Name = @Name";
				}
				using (SqlCommand command = new SqlCommand(qry, conn))
				{
					command.Parameters.AddWithValue("@Name", Name.ToString());
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
							return reader.GetInt32(0);
					}
				}
				return 0;

			});
		}
		/// <summary>
		/// Never returns null: when no row matches, the caller gets a new PKTestGroup with default
		/// values. Unlike the list reader, this query does not load BusinessSegmentID or
		/// MarketSegmentID, and it reads clientid without a null check.
		/// </summary>
		public override PKTestGroup GetPKTestGroup(int ID)
		{
			return m_oRetry.ExecuteWithRetry<PKTestGroup>(conn =>
			{
				PKTestGroup Group = new PKTestGroup();
				string qry = "select PKTestGroupID, ConfiguratorType, Name, clientid, Manufacturer, ConfiguratorClass, PKTestGroupType from PKTestGroup where PKTestGroupID = @PKTestGroupID";
				using (SqlCommand command = CreateCommand(conn, qry, CommandType.Text, null))
				{
					command.Parameters.AddWithValue("@PKTestGroupID", ID);
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
						{
							Group.PKTestGroupID = reader.GetInt32(0);
							Group.ConfiguratorType = (ConfiguratorTypes)reader.GetInt32(1);
							Group.Name = reader.GetString(2);
							Group.ClientID = reader.GetGuid(3);
							if (!reader.IsDBNull(4)) { Group.Manufacturer = reader.GetBoolean(4); }
							if (reader["ConfiguratorClass"] != DBNull.Value) { Group.ConfiguratorClass = (ConfiguratorClasses)reader["ConfiguratorClass"]; }
							if (reader["PKTestGroupType"] != DBNull.Value) { Group.PKTestGroupType = (PKTestGroupTypes)Convert.ToInt32(reader["PKTestGroupType"]); }
						}

					}
				}
				return Group;
			});
		}
		/// <summary>
		/// True when a group row with this ID exists.
		/// </summary>
		public override bool PKGroupExists(int PKTestGroupID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
				string qry = "select PKTestGroupID from PKTestGroup where PKTestGroupID = " + PKTestGroupID.ToString();
				using (SqlCommand command = new SqlCommand(qry, conn))
				{
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
							return true;
					}
				}
				return false;
			});
		}
		/// <summary>
		/// Uses the same client scoping as GetPKTestGroupID: client-specific when clientID is
		/// non-empty, any client otherwise.
		/// </summary>
		public override bool PKGroupExists(string Name, Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
				string qry;
				if (clientID != Guid.Empty)
				{
					qry = "select PKTestGroupID from PKTestGroup where clientid = '" + clientID.ToString() + "' and Name = @Name";
				}
				else
				{
					qry = "select PKTestGroupID from PKTestGroup where Name = @Name";
				}
				using (SqlCommand command = new SqlCommand(qry, conn))
				{
					command.Parameters.AddWithValue("@Name", Name.ToString());
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
							return true;
					}
				}
				return false;
			});
		}
		/// <summary>
		/// True when a test row with this ID exists.
		/// </summary>
		public override bool PKTestExists(int PKTestID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
				using (SqlCommand command = new SqlCommand("select PKTestID from pktest where pktestid = " + PKTestID.ToString(), conn))
				{
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
							return true;
					}
				}
				return false;
			});
		}

		/// <summary>
		/// Returns Guid.Empty both when the group does not exist and when its ClientID is null.
		/// </summary>
		public override Guid GetClientIDFromPKGroup (int PKTestGroupID)
		{
			return m_oRetry.ExecuteWithRetry<Guid>(conn =>
				{
					using (SqlCommand command = new SqlCommand("select ClientID from PKTestGroup where PKtestGroupID = " + PKTestGroupID.ToString(), conn))
				{
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read() && !reader.IsDBNull (0))
							return reader.GetGuid (0);
					}
				}
				return Guid.Empty;
				});
		}

		/// <summary>
		/// With a client, the join scopes the test name to tests whose group belongs to that
		/// client. Without one, a test with that name in any group counts.
		/// </summary>
		public override bool PKTestExists(string Name, Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry<bool>(conn =>
			{
				string qry;
				if (clientID != Guid.Empty)
				{
					qry = "select PKTestID from pktest inner join PKTestGroup on PKTestGroup.PKTestGroupID = PKTest.PKTestGroupID where clientid = '" + clientID.ToString() + "' and pktest.Name = @Name";
				}
				else
				{

					qry = "select PKTestID from pktest where Name = @Name";
				}
				using (SqlCommand command = new SqlCommand(qry, conn))
				{
					command.Parameters.AddWithValue("@Name", Name.ToString());
					using (SqlDataReader reader = command.ExecuteReader())
					{
						if (reader.Read())
							return true;
					}
				}
				return false;
			});
		}
		public override int AddPKTestGroup(PKTestGroup Group)
		{
			return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
			{
				string Command = "insert into PKTestGroup (ConfiguratorType, Name, ClientID, Manufacturer, BusinessSegmentID, ConfiguratorClass, ";
				Command += "MarketSegmentID, PKTestGroupType) values (";
				Command += (int)Group.ConfiguratorType + ", ";
				Command += "@Name, ";
				if (Group.ClientID != Guid.Empty)
					Command += "'" + Group.ClientID.ToString() + "', ";
				else
					Command += "'" + ACCEL_TABLE_GUID.ToString() + "', ";
				Command += Group.Manufacturer ? "1, " : "0, ";
				Command += Group.BusinessSegmentID + ", ";
				Command += (int)Group.ConfiguratorClass + ", ";
				Command += "@MarketSegmentID, ";
				Command += (int)Group.PKTestGroupType + ")";
				using (SqlCommand insertCommand = new SqlCommand(Command, conn, trans))
				{
					insertCommand.Parameters.AddWithValue("@Name", Group.Name ?? string.Empty);
					insertCommand.Parameters.AddWithValue("@MarketSegmentID", Group.MarketSegmentID ?? string.Empty);
					insertCommand.ExecuteNonQuery();
				}

				// Must run on the same connection and transaction as the insert, because
				// @@Identity reports the last identity value generated on that connection.
				return GetIdentity(conn, trans);
			});
		}
		/// <summary>
		/// Returns 0 when the identity query gives no row or a null value.
		/// </summary>
		private int GetIdentity(SqlConnection pplusConn, SqlTransaction trans)
		{
			SqlCommand command = new SqlCommand("select @@Identity as newid", pplusConn,trans);
			using (SqlDataReader idReader = command.ExecuteReader())
			{
				if (idReader.Read())
				{
					if (!idReader.IsDBNull(0))
						return (int)Convert.ToInt32(idReader[0]);
				}
			}
			return 0;
		}
		/// <summary>
		/// Removes only the PKTestGroup row with this ID; nothing else is deleted here.
		/// </summary>
		public override void DeletePKTestGroup(int ID)
		{

			m_oRetry.ExecuteWithRetry((conn,trans) =>
			{
				
				using (SqlCommand command1 = new SqlCommand("delete FROM PKTestGroup where PKTestGroupID = " + ID.ToString(), conn, trans))
					command1.ExecuteNonQuery();
			});
		}
		#endregion
	}
}
