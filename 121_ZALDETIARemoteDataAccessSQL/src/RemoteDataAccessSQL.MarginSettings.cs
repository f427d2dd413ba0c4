/*
 * Reads and saves pricing markup limits, and reads user and client records, from SQL Server. Every
 * query runs inside m_oRetry.ExecuteWithRetry, which supplies the connection. GetMarginPctRange is
 * the central path: it starts from the system-wide percent limits and narrows them, in order, with
 * the current user's limits, the two-step company limits when that feature is on, and the client's
 * limits. Missing or NULL limits are carried as double.MinValue and double.MaxValue until the end.
 * The other members fill clsUser objects from user rows, or return timestamps, client shipping
 * data and integration IDs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.Caching;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry.SqlServer;
using Microsoft.Win32;

namespace ZALDETIA.RemoteDataAccessSQL
{

	public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
	{

		#region IDataAccess implementation

		#region PricingMarginSettings

		/// <summary>
		/// Merges four layers into one percent range. At each layer, a 0/0 range so far is replaced
		/// outright by the next layer, and a 0/0 next layer is skipped. Otherwise the ranges are
		/// intersected: the larger minimum and the smaller maximum win. Example: system 5..50, user
		/// 10..40 gives 10..40; client 0..30 then gives Max(10,0)=10 and Min(40,30)=30, so 10..30.
		/// </summary>
		public override void GetMarginPctRange(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct)
		{
			double dMinAmt, dMaxAmt;
			// The amount limits are read only because the call returns them; this method uses just
			// the percent pair.
			GetSystemMarginSettings(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);

			double dGroupMinPct, dGroupMaxPct;
			// Uses the instance's UserID property, not a parameter, so that property must be set
			// before calling.
			GetUserMarginPctRange(out dGroupMinPct, out dGroupMaxPct);

			// A system row holding 0/0 counts as "no range", and the user range is taken whole,
			// sentinels included.
			if (dMinPct == 0 && dMaxPct == 0)
			{
				dMinPct = dGroupMinPct;
				dMaxPct = dGroupMaxPct;
			}
			else if (dGroupMinPct != 0 || dGroupMaxPct != 0)
			{
				// A MinValue sentinel means no system minimum was stored, so the user's minimum is
				// taken as it is.
				if (dMinPct == double.MinValue)
					dMinPct = dGroupMinPct;
				else
					dMinPct = Math.Max(dMinPct, dGroupMinPct);

				if (dMaxPct == double.MaxValue)
					dMaxPct = dGroupMaxPct;
				else
					dMaxPct = Math.Min(dMaxPct, dGroupMaxPct);

			}

			//Handle Two-Step Company Markup
			if (AppConfig != null && AppConfig.EnableTwoStepCompanyPricingFields && twoStepCompanyID != Guid.Empty)
			{
				TwoStepCompanyData company = this.GetCompany(twoStepCompanyID);

				if (company != null && company.MarkupType != TwoStepCompanyMarkupTypes.None)
				{
					// Company percentages are converted to double so they can be compared with the
					// running range.
					double twoStepMinPct = Convert.ToDouble(company.MinMarkupPercentage);
					double twoStepMaxPct = Convert.ToDouble(company.MaxMarkupPercentage);

					// The && pair binds before ||, so the company range replaces the running range
					// when that range is 0/0 or is still both sentinels.
					if (dMinPct == 0 && dMaxPct == 0 || (dMinPct == double.MinValue && dMaxPct == double.MaxValue))
					{
						dMinPct = twoStepMinPct;
						dMaxPct = twoStepMaxPct;
					}
					else if (twoStepMinPct != 0 || twoStepMaxPct != 0)
					{
						// Here a zero or sentinel minimum counts as unset and takes the company
						// minimum directly.
						if (dMinPct == 0 || dMinPct == double.MinValue)
							dMinPct = twoStepMinPct;
						else
							dMinPct = Math.Max(dMinPct, twoStepMinPct);

						// A zero maximum takes the company maximum. Any other value, including a
						// MaxValue sentinel, goes through Math.Min, which yields the smaller
						// value.
						if (dMaxPct == 0 || dMaxPct == double.MinValue)
							dMaxPct = twoStepMaxPct;
						else
							dMaxPct = Math.Min(dMaxPct, twoStepMaxPct);
					}
				}
			}

			//Handle Client Override Markup
			if (ClientID != Guid.Empty)
			{

				// When the client has no row or NULL columns, this returns MinValue/MaxValue.
				// Those are nonzero, so the else-if below runs, but Math.Max(x, MinValue) and
				// Math.Min(x, MaxValue) leave the range unchanged.
				double dClientMinPct, dClientMaxPct;
				GetClientMarginPctRange(ClientID, out dClientMinPct, out dClientMaxPct);

				if (dMinPct == 0 && dMaxPct == 0)
				{
					dMinPct = dClientMinPct;
					dMaxPct = dClientMaxPct;
				}
				else if (dClientMinPct != 0 || dClientMaxPct != 0)
				{
					if (dMinPct == double.MinValue)
						dMinPct = dClientMinPct;
					else
						dMinPct = Math.Max(dMinPct, dClientMinPct);

					if (dMaxPct == double.MaxValue)
						dMaxPct = dClientMaxPct;
					else
						dMaxPct = Math.Min(dMaxPct, dClientMaxPct);

				}
			}

			// A surviving sentinel on either side resets both ends to 0. Callers therefore get 0/0
			// rather than a half-open range. Example: system min NULL with nothing else set
			// becomes 0/0, even if a maximum was stored.
			if (dMinPct == double.MinValue || dMaxPct == double.MaxValue)
			{
				dMinPct = 0;
				dMaxPct = 0;
			}
		}

		/// <summary>
		/// Reads the client's markup amount limits from its row. It returns MinValue/MaxValue when
		/// there is no row or a column is NULL.
		/// </summary>
		private void GetClientMarginAmtRange(Guid ClientID, out double dMinAmt, out double dMaxAmt)
		{
			double dMinAmttemp = double.MinValue;
			double dMaxAmttemp = double.MaxValue;

			m_oRetry.ExecuteWithRetry(conn => {
				// Resetting at the start of each attempt keeps a retried call from returning
				// values read by a failed earlier attempt.
				dMinAmttemp = double.MinValue;
				dMaxAmttemp = double.MaxValue;

				using (SqlCommand cmdClient = new SqlCommand("select MinMarkupAmt, MaxMarkupAmt from clients where ClientID = @ClientID", conn))
				{
					var paramClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
					paramClientID.Value = ClientID;
					cmdClient.Parameters.Add(paramClientID);
					cmdClient.CommandType = CommandType.Text;
					cmdClient.CommandTimeout = CommandTimeOut;

					using (SqlDataReader dr = cmdClient.ExecuteReader())
					{
						if (dr.Read())
						{
							if (!dr.IsDBNull(0))
								dMinAmttemp = Convert.ToDouble(dr[0]);

							if (!dr.IsDBNull(1))
								dMaxAmttemp = Convert.ToDouble(dr[1]);
						}
					}
				}
			});
			// Out parameters cannot be captured by a lambda, so results pass through locals and
			// are copied out after the retry completes.
			dMinAmt = dMinAmttemp;
			dMaxAmt = dMaxAmttemp;
		}

		/// <summary>
		/// Same pattern as the amount reader, but for the client's percent columns.
		/// </summary>
		private void GetClientMarginPctRange(Guid ClientID, out double dMinPct, out double dMaxPct)
		{
			double dMinPcttemp = double.MinValue;
			double dMaxPcttemp = double.MaxValue;

			m_oRetry.ExecuteWithRetry(conn => {
				dMinPcttemp = double.MinValue;
				dMaxPcttemp = double.MaxValue;

				using (SqlCommand cmdClient = new SqlCommand("select MinMarkupPct, MaxMarkupPct from clients where ClientID = @ClientID", conn))
				{
					var paramClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
					paramClientID.Value = ClientID;
					cmdClient.Parameters.Add(paramClientID);
					cmdClient.CommandType = CommandType.Text;
					cmdClient.CommandTimeout = CommandTimeOut;

					using (SqlDataReader dr = cmdClient.ExecuteReader())
					{
						if (dr.Read())
						{
							if (!dr.IsDBNull(0))
								dMinPcttemp = Convert.ToDouble(dr[0]);

							if (!dr.IsDBNull(1))
								dMaxPcttemp = Convert.ToDouble(dr[1]);
						}
					}
				}
			});
			dMinPct = dMinPcttemp;
			dMaxPct = dMaxPcttemp;
		}

		/// <summary>
		/// Reads the current user's amount limits, keyed by the UserID property. It uses the same
		/// sentinel defaults and per-attempt reset.
		/// </summary>
		private void GetUserMarginAmtRange(out double dMinAmt, out double dMaxAmt)
		{
			double dMinAmttemp = double.MinValue;
			double dMaxAmttemp = double.MaxValue;

			m_oRetry.ExecuteWithRetry(conn => {
				dMinAmttemp = double.MinValue;
				dMaxAmttemp = double.MaxValue;

				using (SqlCommand cmdClient = new SqlCommand("SELECT MinMarkupAmt, MaxMarkupAmt FROM Users WHERE UserID = @UserID", conn))
				{
					var paramUserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
					paramUserID.Value = UserID;
					cmdClient.Parameters.Add(paramUserID);
					cmdClient.CommandType = CommandType.Text;
					cmdClient.CommandTimeout = CommandTimeOut;

					using (SqlDataReader dr = cmdClient.ExecuteReader())
					{
						if (dr.Read())
						{
							if (!dr.IsDBNull(0))
								dMinAmttemp = Convert.ToDouble(dr[0]);

							if (!dr.IsDBNull(1))
								dMaxAmttemp = Convert.ToDouble(dr[1]);
						}
					}
				}
			});
			dMinAmt = dMinAmttemp;
			dMaxAmt = dMaxAmttemp;
		}

		/// <summary>
		/// Reads the current user's percent limits for GetMarginPctRange, keyed by the UserID
		/// property.
		/// </summary>
		private void GetUserMarginPctRange(out double dMinPct, out double dMaxPct)
		{
			double dMinPcttemp = double.MinValue;
			double dMaxPcttemp = double.MaxValue;

			m_oRetry.ExecuteWithRetry(conn => {
				dMinPcttemp = double.MinValue;
				dMaxPcttemp = double.MaxValue;

				using (SqlCommand cmdClient = new SqlCommand("SELECT MinMarkupPct, MaxMarkupPct FROM Users WHERE UserID = @UserID", conn))
				{
					var paramClientID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
					paramClientID.Value = UserID;
					cmdClient.Parameters.Add(paramClientID);
					cmdClient.CommandType = CommandType.Text;
					cmdClient.CommandTimeout = CommandTimeOut;

					using (var dr = cmdClient.ExecuteReader())
					{
						if (dr.Read())
						{
							if (!dr.IsDBNull(0))
								dMinPcttemp = Convert.ToDouble(dr[0]);

							if (!dr.IsDBNull(1))
								dMaxPcttemp = Convert.ToDouble(dr[1]);
						}
					}
				}
			});
			dMinPct = dMinPcttemp;
			dMaxPct = dMaxPcttemp;
		}

		/// <summary>
		/// Reads only the first row of SystemPricingSettings. With no row, all four outputs stay at
		/// their sentinels, and each NULL column keeps its own sentinel.
		/// </summary>
		public override void GetSystemMarginSettings(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
		{
			double dMinPcttemp = double.MinValue;
			double dMaxPcttemp = double.MaxValue;
			double dMinAmttemp = double.MinValue;
			double dMaxAmttemp = double.MaxValue;

			m_oRetry.ExecuteWithRetry(conn => {
				dMinPcttemp = double.MinValue;
				dMaxPcttemp = double.MaxValue;
				dMinAmttemp = double.MinValue;
				dMaxAmttemp = double.MaxValue;

				using (SqlCommand cmdClient = new SqlCommand("SELECT MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt FROM SystemPricingSettings", conn))
				{
					cmdClient.CommandType = CommandType.Text;
					cmdClient.CommandTimeout = CommandTimeOut;

					using (SqlDataReader dr = cmdClient.ExecuteReader())
					{
						if (dr.Read())
						{
							if (!dr.IsDBNull(0))
								dMinPcttemp = Convert.ToDouble(dr[0]);

							if (!dr.IsDBNull(1))
								dMaxPcttemp = Convert.ToDouble(dr[1]);

							if (!dr.IsDBNull(2))
								dMinAmttemp = Convert.ToDouble(dr[2]);

							if (!dr.IsDBNull(3))
								dMaxAmttemp = Convert.ToDouble(dr[3]);
						}
					}
				}
			});
			dMinPct = dMinPcttemp;
			dMaxPct = dMaxPcttemp;
			dMinAmt = dMinAmttemp;
			dMaxAmt = dMaxAmttemp;
		}

		/// <summary>
		/// Sentinel arguments are left out of the stored-procedure call, so callers can pass
		/// MinValue/MaxValue for limits they do not want to send. The call returns true from the
		/// lambda once both steps have run.
		/// </summary>
		public override bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) => {
				using (var cmdSaveTaxBasis = new SqlCommand("UpdateSystemMarginSettings", conn, trans))
				{
					cmdSaveTaxBasis.CommandType = CommandType.StoredProcedure;
					cmdSaveTaxBasis.CommandTimeout = CommandTimeOut;
					if (dMinPct != double.MinValue)
						cmdSaveTaxBasis.Parameters.AddWithValue("@MinPct", dMinPct);

					if (dMaxPct != double.MaxValue)
						cmdSaveTaxBasis.Parameters.AddWithValue("@MaxPct", dMaxPct);

					if (dMinAmt != double.MinValue)
						cmdSaveTaxBasis.Parameters.AddWithValue("@MinAmt", dMinAmt);

					if (dMaxAmt != double.MaxValue)
						cmdSaveTaxBasis.Parameters.AddWithValue("@MaxAmt", dMaxAmt);

					cmdSaveTaxBasis.ExecuteNonQuery();
				}

				// Runs on the same connection and transaction as the settings update, so both take
				// part in one transaction.
				UpdateUsersLastServerUpdate(conn, true, trans);

				return true;
			});
		}
		#endregion PricingMarginSettings


		/// <summary>
		/// Backed by gUserID. The user margin queries read this property, so it decides whose
		/// limits GetMarginPctRange applies.
		/// </summary>
		public override Guid UserID
		{
			get { return gUserID; }
			set { gUserID = value; }
		}

		public override Guid MachineID
		{
			get { return gMachineID; }
			set { gMachineID = value; }
		}
		public override StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess
		{
			get { return m_oSKUDataAccess; }
		}

		public override bool RunningFromApplication
		{
			get => m_bRunningFromApplication;
			set => m_bRunningFromApplication = value;
		}

		/// <summary>
		/// The lock on m_oLockObject lets only one thread at a time run this query on the instance.
		/// The UserID parameter hides the property of the same name here.
		/// </summary>
		public override bool GetUserManufacturerFlag(Guid UserID)
		{
			lock (m_oLockObject)
			{
				return m_oRetry.ExecuteWithRetry(conn =>
				{
					bool flag = false;
					using (SqlCommand cmd = new SqlCommand("Select Manufacturer from users where userid = @UserID", conn))
					{
						var paramClientID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
						paramClientID.Value = UserID;
						cmd.Parameters.Add(paramClientID);
						cmd.CommandType = CommandType.Text;
						cmd.CommandTimeout = CommandTimeOut;

						using (SqlDataReader dr = cmd.ExecuteReader())
						{
							// True only when a row exists, the column is not NULL, and it reads as
							// the int 1. GetInt32 requires the column to be an integer type.
							if (dr.Read() && !dr.IsDBNull(0) && dr.GetInt32(0) == 1)
							{
								flag = true;
							}
						}
					}
					return flag;
				});
			}
		}



		/// <summary>
		/// fills user specific properties of clsUser
		/// </summary>
		public void FillUserAndSecurity(ZALDETIA.User.clsUser user, Guid? clientID)
		{
			m_oRetry.ExecuteWithRetry(conn => {

				// A non-null clientID switches on configurator mode, which also loads and stores
				// the configurator security XML.
				bool bIsConfigurator = clientID != null;
				string userSecurityXml;
				string configuratorSecXml;
				LoadAndMergeSecurityXml(conn, user.UserID, clientID, true, bIsConfigurator, out userSecurityXml, out configuratorSecXml);
				user.SecurityXML = userSecurityXml;

				if (bIsConfigurator)
					user.ConfiguratorSecurityXML = configuratorSecXml;

				// If no row matches, the reader finds nothing and the user keeps its other
				// properties; only the security XML set above has changed.
				var query = "Select UserName, UserFirstName, UserLastName, Manufacturer, QuoteHeaderConfig, lastupdated, userProjects, " +
							"MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt, TwoStepMarkupAmt, TwoStepMarkupPct, Email, MarkupDisplayType, SalesRepID, groupid, " +
							"WindowStoreDefaultID, BusinessSegmentDefaultID, ClientDefaultID, companyaddress1, companyaddress2, companyaddress3, companycity, " +
							"companyemail, companyfax, companyname, companyphone, companystate, companyzip, PasswordExpirationDate, FullName, ContactID, Custom6, UserContext, IntegrationID, " +
                            "TwoStep, ManufacturerRestrictedClients from Users where UserID = @UserID";
				using (var cmd = CreateCommand(conn, query, CommandType.Text, null))
				{
					cmd.Parameters.AddWithValue("@UserID", user.UserID);
					using (SqlDataReader dr = cmd.ExecuteReader())
					{
						if (dr.Read())
						{
							// UserName, QuoteHeaderConfig and LastUpdated are cast without a NULL
							// check, so a NULL in any of them throws InvalidCastException.
							user.UserName = (string)dr["UserName"];
							if (dr["UserFirstName"] != DBNull.Value)
								user.UserFirstName = (string)dr["UserFirstName"];
							if (dr["UserLastName"] != DBNull.Value)
								user.UserLastName = (string)dr["UserLastName"];

							if (dr["Manufacturer"] == DBNull.Value)
								user.Manufacturer = false;
							else
								user.Manufacturer = Convert.ToBoolean(dr["Manufacturer"]);

							user.QuoteHeaderConfigXML = (string)dr["QuoteHeaderConfig"];

							if (dr["userProjects"] != DBNull.Value)
							{
								// A blank or whitespace-only projects value leaves ProjectsXML as
								// it was. Otherwise the untrimmed column value is stored.
								string projectStr = dr["userProjects"].ToString().Trim();
								if (projectStr != String.Empty)
									user.ProjectsXML = (string)dr["userProjects"];
							}

							user.LastUpdate = (DateTime)dr["LastUpdated"];

							if (dr["MinMarkupPct"] != DBNull.Value)
								user.MinMarkupPct = Convert.ToSingle(dr["MinMarkupPct"]);

							if (dr["MaxMarkupPct"] != DBNull.Value)
								user.MaxMarkupPct = Convert.ToSingle(dr["MaxMarkupPct"]);

							if (dr["MinMarkupAmt"] != DBNull.Value)
								user.MinMarkupAmt = Convert.ToSingle(dr["MinMarkupAmt"]);

							if (dr["MaxMarkupAmt"] != DBNull.Value)
								user.MaxMarkupAmt = Convert.ToSingle(dr["MaxMarkupAmt"]);

							if (dr["Email"] != DBNull.Value)
								user.Email = (string)dr["Email"];

							// The value is parsed back from its string form. NULL sets
							// DateTime.MaxValue, so the property always ends up with a value.
							if (dr["PasswordExpirationDate"] != DBNull.Value)
								user.PasswordExpirationDate = DateTime.Parse(dr["PasswordExpirationDate"].ToString());
							else
								user.PasswordExpirationDate = DateTime.MaxValue;

							if (dr["TwoStepMarkupAmt"] != DBNull.Value)
								user.TwoStepMarkupAmt = Convert.ToSingle(dr["TwoStepMarkupAmt"]);

							if (dr["TwoStepMarkupPct"] != DBNull.Value)
								user.TwoStepMarkupPct = Convert.ToSingle(dr["TwoStepMarkupPct"]);

							// The direct (int) cast needs an int column, whereas the sync reader
							// below uses Convert.ToInt32 for the same field.
							if (dr["MarkupDisplayType"] != DBNull.Value)
								user.MarkupDisplayType = (MarkupDisplayTypes)(int)dr["MarkupDisplayType"];

							if (dr["SalesRepID"] != DBNull.Value)
								user.SalesRepID = (Guid)dr["SalesRepID"];

							if (dr["groupid"] != DBNull.Value)
								user.GroupID = (Guid)dr["groupid"];

							if (dr["companyaddress1"] != DBNull.Value) user.CompanyAddress1 = (string)dr["companyaddress1"];
							if (dr["companyaddress2"] != DBNull.Value) user.CompanyAddress2 = (string)dr["companyaddress2"];
							if (dr["companyaddress3"] != DBNull.Value) user.CompanyAddress3 = (string)dr["companyaddress3"];
							if (dr["companycity"] != DBNull.Value) user.CompanyCity = (string)dr["companycity"];
							if (dr["companyemail"] != DBNull.Value) user.CompanyEmail = (string)dr["companyemail"];
							if (dr["companyfax"] != DBNull.Value) user.CompanyFax = (string)dr["companyfax"];
							if (dr["companyname"] != DBNull.Value) user.CompanyName = (string)dr["companyname"];
							if (dr["companyphone"] != DBNull.Value) user.CompanyPhone = (string)dr["companyphone"];
							if (dr["companystate"] != DBNull.Value) user.CompanyState = (string)dr["companystate"];
							if (dr["companyzip"] != DBNull.Value) user.CompanyZip = (string)dr["companyzip"];

							if (dr["ClientDefaultID"] != DBNull.Value)
								user.ClientDefaultID = (Guid)dr["ClientDefaultID"];

							if (dr["WindowStoreDefaultID"] != DBNull.Value)
								user.WindowStoreDefaultID = Convert.ToInt32(dr["WindowStoreDefaultID"]);

							if (dr["BusinessSegmentDefaultID"] != DBNull.Value)
								user.BusinessSegmentDefaultID = Convert.ToInt32(dr["BusinessSegmentDefaultID"]);

							if (dr["Custom6"] != DBNull.Value)
								user.Custom6 = (string)dr["Custom6"];

							if (dr["FullName"] != DBNull.Value)
								user.UserFullName = dr["FullName"].ToString();

							if (dr["UserContext"] != DBNull.Value)
								user.UserContext = (UserContexts)Convert.ToInt32(dr["UserContext"]);

							if (dr["IntegrationID"] != DBNull.Value)
								user.IntegrationID = (string)dr["IntegrationID"];

							if (dr["TwoStep"] != DBNull.Value)
								user.TwoStep = Convert.ToBoolean(dr["TwoStep"]);

	                        if (dr["ManufacturerRestrictedClients"] != DBNull.Value)
		                        user.ManufacturerRestrictedClients = Convert.ToBoolean(dr["ManufacturerRestrictedClients"]);
						}
					}
				}

			});
		}

		/// <summary>
		/// Returns DateTime.MinValue when no user row matches.
		/// </summary>
		public override DateTime GetUserLastUpdated(Guid userId)
		{
			return m_oRetry.ExecuteWithRetry(conn => {
				const string query = "Select lastupdated from Users where UserID = @UserID";
				using (var cmd = CreateCommand(conn, query, CommandType.Text, null))
				{
					cmd.Parameters.AddWithValue("@UserID", userId);
					using (SqlDataReader dr = cmd.ExecuteReader())
					{
						if (dr.Read())
						{
							return dr.GetDateTime(0);
						}
					}
				}

				return DateTime.MinValue;
			});
		}

		/// <summary>
		/// Builds one clsUser per row from the GetAllUsersInformation stored procedure. Unlike
		/// FillUserAndSecurity, nearly every column is NULL-checked, and the hashes and security
		/// XML are read straight from the row.
		/// </summary>
		public override IEnumerable<clsUser> GetAllUsersForSync()
		{
			return m_oRetry.ExecuteWithRetry(conn => {
				var users = new List<clsUser>();

				var cmd = new SqlCommand("GetAllUsersInformation", conn) { CommandType = CommandType.StoredProcedure };
				using (SqlDataReader dr = cmd.ExecuteReader())
				{
					while (dr.Read())
					{
						clsUser user = new clsUser();
						// UserID and UserName are cast without a NULL check, so the procedure must
						// return both for every row.
						user.UserID = (Guid)dr["UserID"];
						user.UserName = (string)dr["UserName"];
						if (dr["Salt"] != DBNull.Value)
							user.Salt = (byte[])dr["Salt"];

						if (dr["HashedPassword"] != DBNull.Value)
							user.HashedPassword = (byte[])dr["HashedPassword"];

						if (dr["Email"] != DBNull.Value)
							user.Email = (string)dr["Email"];

						if (dr["LastUpdated"] != DBNull.Value)
							user.LastUpdate = (DateTime)dr["LastUpdated"];

						if (dr["Manufacturer"] != DBNull.Value)
							user.Manufacturer = Convert.ToBoolean(dr["Manufacturer"]);

						if (dr["GroupID"] != DBNull.Value)
							user.GroupID = (Guid)dr["GroupID"];

						if (dr["MinMarkupPct"] != DBNull.Value)
							user.MinMarkupPct = Convert.ToSingle(dr["MinMarkupPct"]);

						if (dr["MaxMarkupPct"] != DBNull.Value)
							user.MaxMarkupPct = Convert.ToSingle(dr["MaxMarkupPct"]);

						if (dr["MinMarkupAmt"] != DBNull.Value)
							user.MinMarkupAmt = Convert.ToSingle(dr["MinMarkupAmt"]);

						if (dr["MaxMarkupAmt"] != DBNull.Value)
							user.MaxMarkupAmt = Convert.ToSingle(dr["MaxMarkupAmt"]);

						if (dr["TwoStepMarkupAmt"] != DBNull.Value)
							user.TwoStepMarkupAmt = Convert.ToSingle(dr["TwoStepMarkupAmt"]);

						if (dr["TwoStepMarkupPct"] != DBNull.Value)
							user.TwoStepMarkupPct = Convert.ToSingle(dr["TwoStepMarkupPct"]);

						if (dr["MarkupDisplayType"] != DBNull.Value)
							user.MarkupDisplayType = (MarkupDisplayTypes)Convert.ToInt32(dr["MarkupDisplayType"]);

						// A NULL PerformanceProfile falls back to DefaultProfile; if both are
						// NULL, the property is left unset.
						if (dr["PerformanceProfile"] != DBNull.Value)
							user.PerformanceProfile = (string)dr["PerformanceProfile"];
						else if (dr["DefaultProfile"] != DBNull.Value)
							user.PerformanceProfile = (string)dr["DefaultProfile"];

						if (dr["RemoteSQLServerID"] != DBNull.Value)
							user.RemoteSQLServerID = Convert.ToInt32(dr["RemoteSQLServerID"]);

						if (dr["SalesRepID"] != DBNull.Value)
							user.SalesRepID = (Guid)dr["SalesRepID"];

						// WindowStoreDefaultID and BusinessSegmentDefaultID use direct (int) casts
						// here, so those columns must be int.
						if (dr["WindowStoreDefaultID"] != DBNull.Value)
							user.WindowStoreDefaultID = (int)dr["WindowStoreDefaultID"];

						if (dr["ClientDefaultID"] != DBNull.Value)
							user.ClientDefaultID = (Guid)dr["ClientDefaultID"];

						if (dr["BusinessSegmentDefaultID"] != DBNull.Value)
							user.BusinessSegmentDefaultID = (int)dr["BusinessSegmentDefaultID"];

						if (dr["IntegrationID"] != DBNull.Value)
							user.IntegrationID = (string)dr["IntegrationID"];

						if (dr["CompanyName"] != DBNull.Value) user.CompanyName = (string)dr["CompanyName"];
						if (dr["CompanyAddress1"] != DBNull.Value) user.CompanyAddress1 = (string)dr["CompanyAddress1"];
						if (dr["CompanyAddress2"] != DBNull.Value) user.CompanyAddress2 = (string)dr["CompanyAddress2"];
						if (dr["CompanyAddress3"] != DBNull.Value) user.CompanyAddress3 = (string)dr["CompanyAddress3"];
						if (dr["CompanyCity"] != DBNull.Value) user.CompanyCity = (string)dr["CompanyCity"];
						if (dr["CompanyEmail"] != DBNull.Value) user.CompanyEmail = (string)dr["CompanyEmail"];
						if (dr["CompanyFax"] != DBNull.Value) user.CompanyFax = (string)dr["CompanyFax"];
						if (dr["CompanyPhone"] != DBNull.Value) user.CompanyPhone = (string)dr["CompanyPhone"];
						if (dr["CompanyState"] != DBNull.Value) user.CompanyState = (string)dr["CompanyState"];
						if (dr["CompanyZip"] != DBNull.Value) user.CompanyZip = (string)dr["CompanyZip"];

						if (dr["PasswordExpirationDate"] != DBNull.Value)
							user.PasswordExpirationDate = (DateTime)dr["PasswordExpirationDate"];

						if (dr["Custom6"] != DBNull.Value)
							user.Custom6 = (string)dr["Custom6"];

						if (dr["FullName"] != DBNull.Value)
							user.UserFullName = (string)dr["FullName"];

						if (dr["UserContext"] != DBNull.Value)
							user.UserContext = (UserContexts)Convert.ToInt32(dr["UserContext"]);

						if (dr["TwoStep"] != DBNull.Value)
							user.TwoStep = Convert.ToBoolean(dr["TwoStep"]);

						if (dr["CellPhone"] != DBNull.Value)
							user.CellPhoneNumber = (string)dr["CellPhone"];

						if (dr["QuoteHeaderConfig"] != DBNull.Value)
							user.QuoteHeaderConfigXML = (string)dr["QuoteHeaderConfig"];

						if (dr["SecurityXML"] != DBNull.Value)
							user.SecurityXML = (string)dr["SecurityXML"];

						users.Add(user);

					}
				}

				return users;

			});
		}

		/// <summary>
		/// Fills a DataSet from the stored procedure, placing the first result set in a table named
		/// ClientsShipAddresses.
		/// </summary>
		public override DataSet GetClientShipping(string IntegrationID)
		{
			return m_oRetry.ExecuteWithRetry(conn => {
				DataSet ds;

				using (var cmd = new SqlCommand("dbo.GetClientShipAddrForIntegration", conn)
								{
									CommandType = CommandType.StoredProcedure,
									CommandTimeout = CommandTimeOut
								})
				{
					cmd.Parameters.AddWithValue("@IntegrationID", IntegrationID);
					var dap = new SqlDataAdapter(cmd);
					ds = new DataSet();
					dap.Fill(ds, "ClientsShipAddresses");
				}

				return ds;

			});
		}

		/// <summary>
		/// Returns the string "0" when the client has no row or its IntegrationID is NULL.
		/// </summary>
		public override string GetIntegrationID(Guid clientID)
		{
			return m_oRetry.ExecuteWithRetry(conn => {
				string integID = "0";
				const string query = "Select IntegrationID from Clients where ClientID = @ClientID";
				using (var cmd = new SqlCommand(query, conn))
				{
					var paramClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
					paramClientID.Value = clientID;
					cmd.Parameters.Add(paramClientID);
					cmd.CommandTimeout = CommandTimeOut;
					cmd.CommandType = System.Data.CommandType.Text;

					using (var dr = cmd.ExecuteReader())
					{
						if (dr.Read() && !dr.IsDBNull(0))
						{
							integID = dr.GetString(0);
						}
					}
				}
				return integID;
			});
		}

		#endregion IDataAccess implementation



	}
}
