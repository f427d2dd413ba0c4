/*
 * Reads and writes user-management records (users, clients, two-step companies, sales-rep links,
 * machines, reports, application links and preferences) in a SQL Server database. Database work
 * runs in delegates handed to one retry helper built in the constructor. The helper supplies the
 * connection, plus a transaction for write paths, and each command is enlisted in that
 * transaction. Helpers that take conn and trans as arguments run inside a caller's delegate, so
 * one update shares a single transaction. Other calls go to a short-lived RemoteDataAccessSQL
 * built per call from the same connection string and configuration. Several Users and Clients
 * writes load the current row into a DataSet and let a command builder produce the SQL; the only
 * mutable instance state is the lock owner used by GetLock and ReleaseLock.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using System.Linq;
using ZALDETIA.User;
using ZALDETIA.AutoloaderLib.Shared;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.RemoteDataAccessSQL;
using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.UserManagement
{
	using RemoteDataAccessSQL = ZALDETIA.RemoteDataAccessSQL.RemoteDataAccessSQL;

	/// <summary> 
	/// Contains routines for general management data access
	/// </summary>
  
	public class UserManagementDataAccessGeneral
	{
		/// <summary>
		/// Owner of the in-process lock handed out by GetLock; Guid.Empty means nobody holds it. It
		/// lives only in this object and is never stored in the database, so it only coordinates
		/// callers that share this instance.
		/// </summary>
		private Guid m_CurrentUserID;
		/// <summary>
		/// Connection string handed to the retry helper and to every RemoteDataAccessSQL created
		/// here. It is also used to choose between NVarChar and VarChar for pattern and company
		/// string parameters.
		/// </summary>
		private string	m_sDBConnection;
		/// <summary>
		/// Application configuration, which may be null. InsertUser, DeleteUser, UpdateUser,
		/// UpdateUsersToApps and GetWindowStoreOptions read it without a null check, so they need a
		/// configuration. RetrievePossibleGroupsFor and UpdatePasswordUser accept a null one.
		/// </summary>
		private clsApplicationConfiguration m_oAppConfig = null;
		/// <summary>
		/// Retry helper created once by the constructor and shared by every method that runs SQL
		/// through ExecuteWithRetry, both the read-only connection form and the
		/// connection-plus-transaction form.
		/// </summary>
		private FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry m_retry;
		/// <summary>  
		/// Constructor 
		/// </summary>
		/// <param name="DBConnection">Connection string to the database</param>
		public UserManagementDataAccessGeneral(string DBConnection, clsApplicationConfiguration AppConfig)
		{
			// The connection string is kept for later, because RemoteDataAccessSQL instances and
			// the I18N checks need it after construction as well as the retry helper.
			m_sDBConnection = DBConnection;
			m_oAppConfig = AppConfig;
			// With a configuration, the retry helper gets the retry count, the flag for retrying
			// all exceptions and the chaos settings (enable flag, rate, fail at most once).
			// Without one it is built from the connection string alone.
			if (AppConfig != null)
			{
				m_retry = new FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry(DBConnection, null, AppConfig.SqlRetryAllExceptions, AppConfig.SqlRetryCount, AppConfig.SqlRetryEnableChaos, AppConfig.SqlRetryChaosRate, AppConfig.SqlRetryChaosFailAtMostOnce);
			}
			else
			{
				m_retry = new FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry(DBConnection);
			}
		}


		/// <summary> Returns a list of clients from the Clients table.
		/// </summary>
		/// <returns>ClientDataList</returns>
		public ClientDataList GetClientInfoArray(Guid ClientID)
		{
			// Runs dbo.GetClientInfoArray for one client ID and turns each row into a ClientData.
			// A nullable column is copied only when it is not DBNull, so a NULL column leaves that
			// ClientData property at its default. The list is created inside the delegate, so each
			// invocation of the delegate starts from an empty list.
			return m_retry.ExecuteWithRetry(conn =>
			{
				ClientDataList clients = new ClientDataList();
				RemoteDataAccessSQL dataAccess = null;
				// One RemoteDataAccessSQL is held open for the whole read, because every row asks
				// it for the client's serialized quoting preferences. The using block disposes it
				// before the list is returned.
				using (dataAccess = GetRemoteDataAccessSQL())
				{
					ClientData client = new ClientData();
					using (SqlCommand comm = new SqlCommand("dbo.GetClientInfoArray", conn))
					{
						comm.CommandType = System.Data.CommandType.StoredProcedure;
						comm.Parameters.AddWithValue("@clientID", ClientID);
						using (SqlDataReader sqlResults = comm.ExecuteReader())
						{
							while (sqlResults.Read())
							{
								client = new ClientData();

								if (sqlResults["ClientID"] != System.DBNull.Value)
								{
									client.ClientID = (Guid)sqlResults["ClientID"];
								}

								if (sqlResults["ClientName"] != System.DBNull.Value)
								{
									client.ClientName = (string)sqlResults["ClientName"];
								}

								if (sqlResults["BillName"] != System.DBNull.Value)
								{
									client.BillName = (string)sqlResults["BillName"];
								}

								if (sqlResults["BillTo"] != System.DBNull.Value)
								{
									client.BillTo = (string)sqlResults["BillTo"];
								}
								
								if (sqlResults["BillAddress1"] != System.DBNull.Value)
								{
									client.BillAddress1 = (string)sqlResults["BillAddress1"];
								}
								
								if (sqlResults["BillAddress2"] != System.DBNull.Value)
								{
									client.BillAddress2 = (string)sqlResults["BillAddress2"];
								}
								if (sqlResults["BillAddress3"] != System.DBNull.Value)
								{
									client.BillAddress3 = (string)sqlResults["BillAddress3"];
								}
								if (sqlResults["BillCity"] != System.DBNull.Value)
								{
									client.BillCity = (string)sqlResults["BillCity"];
								}
								if (sqlResults["BillState"] != System.DBNull.Value)
								{
									client.BillState = (string)sqlResults["BillState"];
								}
								
								if (sqlResults["BillZip"] != System.DBNull.Value)
								{
									client.BillZip = (string)sqlResults["BillZip"];
								}
								
								if (sqlResults["BillCountry"] != System.DBNull.Value)
								{
									client.BillCountry = (string)sqlResults["BillCountry"];
								}
								
								if (sqlResults["BillPhone"] != System.DBNull.Value)
								{
									client.BillPhone = (string)sqlResults["BillPhone"];
								}
								
								if (sqlResults["BillMobilePhone"] != System.DBNull.Value)
								{
									client.BillMobilePhone = (string)sqlResults["BillMobilePhone"];
								}
								
								if (sqlResults["BillFax"] != System.DBNull.Value)
								{
									client.BillFax = (string)sqlResults["BillFax"];
								}
								
								if (sqlResults["IntegrationID"] != System.DBNull.Value)
								{
									client.IntegrationID = (string)sqlResults["IntegrationID"];
								}
								if (sqlResults["ExtraData"] != System.DBNull.Value)
								{
									client.ExtraData = (string)sqlResults["ExtraData"];
								}
								if (sqlResults["MinMarkupPct"] != System.DBNull.Value)
								{
									// The markup bounds go through Convert.ToSingle, so a float,
									// real, decimal or money column all become a C# float here,
									// with the precision loss of float.
									client.MinMarkupPct = Convert.ToSingle(sqlResults["MinMarkupPct"]);
								}
											
								if (sqlResults["MaxMarkupPct"] != System.DBNull.Value)
								{
									client.MaxMarkupPct = Convert.ToSingle(sqlResults["MaxMarkupPct"]);
								}
								if (sqlResults["MinMarkupAmt"] != System.DBNull.Value)
								{
									client.MinMarkupAmt = Convert.ToSingle(sqlResults["MinMarkupAmt"]);
								}
								if (sqlResults["MaxMarkupAmt"] != System.DBNull.Value)
								{
									client.MaxMarkupAmt = Convert.ToSingle(sqlResults["MaxMarkupAmt"]);
								}
								if (sqlResults["MarkupType"] != System.DBNull.Value)
								{
									// MarkupType is unboxed directly to int, so the column must
									// come back as a SQL int; a smallint or tinyint value would
									// make this cast throw InvalidCastException.
									client.MarkupType = (int)sqlResults["MarkupType"];
								}
								if (sqlResults["clientSecurityXML"] != System.DBNull.Value)
								{
									client.clientSecurityXML = (string)sqlResults["clientSecurityXML"];
								}
								if (sqlResults["Comment"] != System.DBNull.Value)
								{
									client.Comment = (string)sqlResults["Comment"];
								}
								if (sqlResults["ClientTerms"] != System.DBNull.Value)
								{
									client.ClientTerms = (string)sqlResults["ClientTerms"];
								}

								if (sqlResults["CreditHold"] != System.DBNull.Value)
								{
									// Convert.ToBoolean accepts a bit column or a numeric one; for
									// a number, any nonzero value gives true and 0 gives false.
									client.CreditHold = Convert.ToBoolean(sqlResults["CreditHold"]);
								}

								if (sqlResults["NeedsAttention"] != System.DBNull.Value)
								{
									client.NeedsAttention = Convert.ToBoolean(sqlResults["NeedsAttention"]);
								}

								if (sqlResults["CreditLimit"] != System.DBNull.Value)
								{
									client.CreditLimit = Convert.ToDouble(sqlResults["CreditLimit"]);
								}

								if (sqlResults["HasCreditLimit"] != System.DBNull.Value)
								{
									// The database column is HasCreditLimit, while the property it
									// fills is ClientHasCreditLimit.
									client.ClientHasCreditLimit = Convert.ToBoolean(sqlResults["HasCreditLimit"]);
								}
								
								if (sqlResults["ProductionPriority"] != System.DBNull.Value)
								{
									client.ProductionPriority = Convert.ToInt32(sqlResults["ProductionPriority"]);
								}

								if (sqlResults["Email"] != System.DBNull.Value)
								{
									// The null test uses "Email" and the read uses "email".
									// SqlDataReader name lookup falls back to a case-insensitive
									// match when no exact match exists, so both reach the same
									// column.
									client.Email = (string)sqlResults["email"];
								}

								if (sqlResults["ContractAdjustments"] != System.DBNull.Value)
								{
									client.ContractAdjustments = Convert.ToBoolean(sqlResults["ContractAdjustments"]);
								}

								if (sqlResults["PORequired"] != System.DBNull.Value)
								{
									client.PORequired = Convert.ToBoolean(sqlResults["PORequired"]);
								}

								if (sqlResults["DealerClientType"] != System.DBNull.Value)
								{
									client.DealerClientType = Convert.ToInt32(sqlResults["DealerClientType"]);
								}

								if (sqlResults["CreditCardType"] != System.DBNull.Value)
								{
									client.CreditCardType = Convert.ToInt32(sqlResults["CreditCardType"]);
								}

                                if (sqlResults["CreditCardNumberEnc"] != System.DBNull.Value)
                                {
                                    // The stored card number is binary and is handed to callers as
                                    // a Base64 string. UpdateClient turns that string back into
                                    // bytes with FromBase64String, so the encoding on both sides
                                    // has to stay the same.
                                    client.CreditCardNumber = Convert.ToBase64String((byte[])sqlResults["CreditCardNumberEnc"]);
                                }

								if (sqlResults["CreditCardExpirationDate"] != System.DBNull.Value)
								{
									// The card text fields go through ToString, so any column type
									// is accepted and a date column would come back in the server
									// culture's date format.
									client.CreditCardExpirationDate = sqlResults["CreditCardExpirationDate"].ToString();
								}

								if (sqlResults["CreditCardNameOnCard"] != System.DBNull.Value)
								{
									client.CreditCardNameOnCard = sqlResults["CreditCardNameOnCard"].ToString();
								}

								if (sqlResults["CreditCardStreetAddress"] != System.DBNull.Value)
								{
									client.CreditCardStreetAddress = sqlResults["CreditCardStreetAddress"].ToString();
								}

								if (sqlResults["CreditCardZipCode"] != System.DBNull.Value)
								{
									client.CreditCardZipCode = sqlResults["CreditCardZipCode"].ToString();
								}

								if (sqlResults["UseCustomerListPriceCodes"] != System.DBNull.Value)
								{
									client.UseCustomerListPriceCodes = Convert.ToBoolean(sqlResults["UseCustomerListPriceCodes"]);
								}

								if (sqlResults["LastPricingUpdate"] != System.DBNull.Value)
								{
									client.LastPricingUpdate = Convert.ToDateTime(sqlResults["LastPricingUpdate"]);
								}

								if (sqlResults["CreditBalance"] != System.DBNull.Value)
								{
									client.CreditBalance = Convert.ToDouble(sqlResults["CreditBalance"]);
								}

								if (sqlResults["Status"] != System.DBNull.Value)
								{
									client.Status = Convert.ToInt32(sqlResults["Status"]);
								}

								if (sqlResults["AllowTwoStepCompanyDiscounts"] != System.DBNull.Value)
								{
									// Unlike the other flags, this one is unboxed straight to
									// bool, so the column must be a SQL bit; an integer column
									// would make the cast throw.
									client.AllowTwoStepCompanyDiscounts = (bool)sqlResults["AllowTwoStepCompanyDiscounts"];
								}

								if (sqlResults["EnableAutoGenerateSentQuoteXMLFile"] != System.DBNull.Value)
								{
									client.EnableAutoGenerateSentQuoteXMLFile = Convert.ToBoolean(sqlResults["EnableAutoGenerateSentQuoteXMLFile"]);
								}

								// Companies and preferences are loaded with the ClientID argument
								// for every row. GetCompaniesForClient starts its own
								// ExecuteWithRetry call while this reader is still open, and each
								// company triggers a further call for its discounts.
								client.Company = GetCompaniesForClient(ClientID);
                                // The preferences come back already serialized; UpdateClient later
                                // parses the same string form in UpdateClientPreferences when a
                                // client is saved.
                                client.SerializedQuotingPreferences = dataAccess.GetClientPreferencesSerialized(ClientID);
								clients.Add(client);
							}
						}
					}
				}

				return clients;
			});
		}


		/// <summary>
		/// Try to lock given client.
		/// </summary>
		/// <param name="ClientID">client to lock</param>
		/// <param name="UserID">user who is locking this client</param>
		/// <param name="LockedByUserName">in case there is a lock this field would return user name of lock owner</param>
		/// <param name="LockedTime">in case there is a lock this field would return time the lock was created</param>
		public bool GetClientLock(Guid ClientID, Guid UserID, out string LockedByUserName, out DateTime LockedTime)
		{
			// Forwards to a fresh RemoteDataAccessSQL that is disposed when the call returns; the
			// lock owner name and lock time come back through the out parameters exactly as that
			// call sets them.
			using (var remoteDataAccessSql = GetRemoteDataAccessSQL())
			{
				return remoteDataAccessSql.GetClientLock(ClientID, UserID, out LockedByUserName, out LockedTime);
			}
		}
		
		/// <summary>
		/// Release lock on the given client.
		/// </summary>
		/// <param name="ClientID">id of the client</param>
		/// <param name="UserID">ID of the lock owner</param>
		/// <returns>true if lock was released, false otherwise</returns>
		public bool ReleaseClientLock(Guid ClientID,Guid UserID)
		{ 
			// Same forwarding pattern as GetClientLock; the result is whatever the
			// RemoteDataAccessSQL release call returns.
			using (var remoteDataAccessSql = GetRemoteDataAccessSQL())
			{
				return remoteDataAccessSql.ReleaseClientLock(ClientID, UserID);
			}
		}

		/// <summary>
		/// Check that client is locked.
		/// </summary>
		/// <param name="ClientID">id of the client</param>
		/// <param name="UserID">ID of the lock owner</param>
		/// <returns>result of the lock check</returns>
		public bool CheckClientLock(Guid ClientID, Guid UserID)
		{
			// Same forwarding pattern; no lock is taken or released here, only checked.
			using (var remoteDataAccessSql = GetRemoteDataAccessSQL())
			{
				return remoteDataAccessSql.CheckClientLock(ClientID, UserID);
			}
		}


		/// <summary>
		/// Returns user information.
		/// </summary>
		/// <param name="UserID">user id</param>
		/// <returns>user parameters</returns>
		///
		public UserDataMgtList GetUserInfo(Guid UserID)
		{
			// Runs AcquireUserInformation and maps each row to a UserDataMgt. The leading columns
			// are read by ordinal and the later ones by name, so the procedure's column order must
			// match the ordinals used here. After the reader is closed, each user gets sales-rep
			// IDs on the same connection and brand IDs through RemoteDataAccessSQL.
			return m_retry.ExecuteWithRetry(conn =>
			{
				UserDataMgtList users = new UserDataMgtList();
				using (var remoteData = GetRemoteDataAccessSQL())
				{
					UserDataMgt user;
					// The command is disposed in the finally block instead of a using statement;
					// either way it is released even if executing or reading throws.
					SqlCommand comm = new SqlCommand("AcquireUserInformation", conn);
					try
					{
						// 900 seconds (15 minutes) replaces the default command timeout of 30
						// seconds for this procedure.
						comm.CommandTimeout = 900;
						comm.CommandType = CommandType.StoredProcedure;
						// CreateParams declares @UserID with an explicit UniqueIdentifier type
						// instead of letting AddWithValue infer it from the Guid.
						CreateParams(comm, "@UserID", SqlDbType.UniqueIdentifier, UserID);


						using (System.Data.SqlClient.SqlDataReader sqlResults = comm.ExecuteReader())
						{
							while (sqlResults.Read())
							{
								user = new UserDataMgt();
								if (!sqlResults.IsDBNull(0))
								{
									user.UserID = sqlResults.GetGuid(0);
								}

								if (!sqlResults.IsDBNull(1))
								{
									user.UserName = sqlResults.GetString(1);
								}

								// Password hash and salt are read by column name as raw byte
								// arrays; ordinal 2 is not read by position, and the ordinal reads
								// resume at 3.
								if (sqlResults["HashedPassword"] != System.DBNull.Value)
								{
									user.HashedPassword = (byte[])sqlResults["HashedPassword"];
								}

								if (sqlResults["Salt"] != System.DBNull.Value)
								{
									user.Salt = (byte[])sqlResults["Salt"];
								}

								if (!sqlResults.IsDBNull(3))
								{
									user.QuoteHeaderConfigXML = sqlResults.GetString(3);
								}

								if (!sqlResults.IsDBNull(4))
								{
									user.LastUpdate = sqlResults.GetDateTime(4);
								}

								if (!sqlResults.IsDBNull(5))
								{
									user.LastServerLogin = sqlResults.GetDateTime(5);
								}

								// GetValue plus Convert.ToBoolean accepts either a bit or a
								// numeric column, with nonzero meaning true.
								if (!sqlResults.IsDBNull(6))
								{
									user.SuperUser = Convert.ToBoolean(sqlResults.GetValue(6));
								}

								if (!sqlResults.IsDBNull(7))
								{
									user.Email = sqlResults.GetString(7);
								}

								if (!sqlResults.IsDBNull(8))
								{
									user.Manufacturer = Convert.ToBoolean(sqlResults.GetValue(8));
								}

								if (!sqlResults.IsDBNull(9))
								{
									user.SecurityXML = sqlResults.GetString(9);
								}

								if (!sqlResults.IsDBNull(10))
								{
									user.GroupID = sqlResults.GetGuid(10);
								}

								if (!sqlResults.IsDBNull(11))
								{
									user.FirstName = sqlResults.GetString(11);
								}

								if (!sqlResults.IsDBNull(12))
								{
									user.LastName = sqlResults.GetString(12);
								}

								if (!sqlResults.IsDBNull(13))
								{
									user.Phone = sqlResults.GetString(13);
								}

								if (!sqlResults.IsDBNull(14))
								{
									user.Fax = sqlResults.GetString(14);
								}

								if (!sqlResults.IsDBNull(15))
								{
									user.Address1 = sqlResults.GetString(15);
								}

								if (!sqlResults.IsDBNull(16))
								{
									user.Address2 = sqlResults.GetString(16);
								}

								if (!sqlResults.IsDBNull(17))
								{
									user.City = sqlResults.GetString(17);
								}

								if (!sqlResults.IsDBNull(18))
								{
									user.State = sqlResults.GetString(18);
								}

								if (!sqlResults.IsDBNull(19))
								{
									user.Zipcode = sqlResults.GetString(19);
								}

								if (!sqlResults.IsDBNull(20))
								{
									user.UserProjects = sqlResults.GetString(20);
								}

								if (!sqlResults.IsDBNull(21))
								{
									user.GroupName = sqlResults.GetString(21);
								}
								if (!sqlResults.IsDBNull(22))
								{
									// GetSqlDouble only works on a SQL float column and throws
									// InvalidCastException on any other type. The SqlDouble is
									// cast to double and then narrowed to float, e.g. 12.345678901
									// becomes about 12.345679.
									user.MinMarkupPct = (float)(double)sqlResults.GetSqlDouble(22);
								}
								if (!sqlResults.IsDBNull(23))
								{
									user.MaxMarkupPct = (float)(double)sqlResults.GetSqlDouble(23);
								}
								if (!sqlResults.IsDBNull(24))
								{
									user.MinMarkupAmt = (float)(double)sqlResults.GetSqlDouble(24);
								}
								if (!sqlResults.IsDBNull(25))
								{
									user.MaxMarkupAmt = (float)(double)sqlResults.GetSqlDouble(25);
								}
								if (!sqlResults.IsDBNull(26))
								{
									user.TwoStepMarkupAmt = (float)(double)sqlResults.GetSqlDouble(26);
								}

								if (!sqlResults.IsDBNull(27))
								{
									user.TwoStepMarkupPct = (float)(double)sqlResults.GetSqlDouble(27);
								}

								if (!sqlResults.IsDBNull(28))
								{
									user.CompanyName = sqlResults.GetString(28);
								}

								if (!sqlResults.IsDBNull(29))
								{
									user.CompanyAddress1 = sqlResults.GetString(29);
								}

								if (!sqlResults.IsDBNull(30))
								{
									user.CompanyAddress2 = sqlResults.GetString(30);
								}

								if (!sqlResults.IsDBNull(31))
								{
									user.CompanyAddress3 = sqlResults.GetString(31);
								}

								if (!sqlResults.IsDBNull(32))
								{
									user.CompanyCity = sqlResults.GetString(32);
								}

								if (!sqlResults.IsDBNull(33))
								{
									user.CompanyState = sqlResults.GetString(33);
								}

								if (!sqlResults.IsDBNull(34))
								{
									user.CompanyFax = sqlResults.GetString(34);
								}

								if (!sqlResults.IsDBNull(35))
								{
									user.CompanyPhone = sqlResults.GetString(35);
								}

								if (!sqlResults.IsDBNull(36))
								{
									user.CompanyZip = sqlResults.GetString(36);
								}

								if (!sqlResults.IsDBNull(37))
								{
									user.CompanyEmail = sqlResults.GetString(37);
								}

								if (!sqlResults.IsDBNull(38))
								{
									// FullName is read here by ordinal and read again further down
									// by name; the later read overwrites this one whenever that
									// column is not NULL.
									user.FullName = sqlResults.GetString(38);
								}

								if (!sqlResults.IsDBNull(39))
								{
									user.MarkupDisplayType = sqlResults.GetInt32(39);
								}

								if (sqlResults["SalesRepID"] != System.DBNull.Value)
								{
									user.SalesRepID = (Guid)sqlResults["SalesRepID"];
								}
								if (sqlResults["Status"] != System.DBNull.Value)
								{
									// Status is converted through its text form, so any integer
									// column type works: a tinyint 2 prints as "2" and parses to
									// 2. Text that is not an integer throws FormatException.
									string status = sqlResults["Status"].ToString();
									user.UserStatus = Convert.ToInt32(status);
								}

								if (sqlResults["WindowStoreDefaultID"] != System.DBNull.Value)
								{
									string wsno = sqlResults["WindowStoreDefaultID"].ToString();
									// Like Status, the default IDs go through ToString and
									// Convert.ToInt32, so tinyint, smallint or int columns all
									// work.
									user.WindowStoreDefaultID = Convert.ToInt32(wsno);
								}

								if (sqlResults["BusinessSegmentDefaultID"] != System.DBNull.Value)
								{
									string bsno = sqlResults["BusinessSegmentDefaultID"].ToString();
									user.BusinessSegmentDefaultID = Convert.ToInt32(bsno);
								}

								if (sqlResults["ClientDefaultID"] != System.DBNull.Value)
								{
									user.ClientDefaultID = (Guid)sqlResults["ClientDefaultID"];
								}

								if (sqlResults["Custom1"] != System.DBNull.Value)
								{
									user.CustomField1 = sqlResults["Custom1"].ToString();
								}
								if (sqlResults["Custom2"] != System.DBNull.Value)
								{
									user.CustomField2 = sqlResults["Custom2"].ToString();
								}
								if (sqlResults["Custom3"] != System.DBNull.Value)
								{
									user.CustomField3 = sqlResults["Custom3"].ToString();
								}
								if (sqlResults["Custom4"] != System.DBNull.Value)
								{
									user.CustomField4 = sqlResults["Custom4"].ToString();
								}
								if (sqlResults["Custom5"] != System.DBNull.Value)
								{
									user.CustomField5 = sqlResults["Custom5"].ToString();
								}

								if (sqlResults["DealerAdmin"] != System.DBNull.Value)
								{
									// These three values are unboxed straight to int, so their
									// columns must be SQL int.
									user.DealerAdmin = (int)sqlResults["DealerAdmin"];
								}

								if (sqlResults["UserNamePrefix"] != System.DBNull.Value)
								{
									user.UserNamePrefix = (int)sqlResults["UserNamePrefix"];
								}

								if (sqlResults["RemoteSQLServerID"] != System.DBNull.Value)
								{
									user.RemoteServerID = (int)sqlResults["RemoteSQLServerID"];
								}

								if (sqlResults["FullName"] != System.DBNull.Value)
								{
									user.FullName = sqlResults["FullName"].ToString();
								}

								// A NULL expiration date becomes DateTime.MaxValue.
								// CopyUserToDataRow turns MaxValue back into NULL, so reading and
								// then saving a user keeps the column NULL.
								if (sqlResults["PasswordExpirationDate"] != System.DBNull.Value)
								{
									user.PasswordExpirationDate = (DateTime)sqlResults["PasswordExpirationDate"];
								}
								else
								{
									user.PasswordExpirationDate = DateTime.MaxValue;
								}

								if (sqlResults["IntegrationID"] != System.DBNull.Value)
								{
									user.IntegrationID = (string)sqlResults["IntegrationID"];
								}

								if (sqlResults["ContactID"] != System.DBNull.Value)
								{
									user.ContactID = (string)sqlResults["ContactID"];
								}

								if (sqlResults["ContactName"] != System.DBNull.Value)
								{
									user.ContactName = (string)sqlResults["ContactName"];
								}

								if (sqlResults["UserContext"] != System.DBNull.Value)
								{
									user.UserContext = Convert.ToInt32(sqlResults["UserContext"]);
								}

                                if (sqlResults["TwoStep"] != System.DBNull.Value)
                                {
                                    user.TwoStep = Convert.ToBoolean(sqlResults["TwoStep"]);
                                }
								if (sqlResults["CellPhone"] != System.DBNull.Value)
								{
									user.CellPhoneNumber = sqlResults["CellPhone"].ToString();
								}

								// These two columns have no DBNull check. Convert.ToBoolean on
								// DBNull throws InvalidCastException, so the procedure must always
								// return a value for them.
								user.ManufacturerRestrictedClients = Convert.ToBoolean(sqlResults["ManufacturerRestrictedClients"]);
								user.AutoAddNewBrands = Convert.ToBoolean(sqlResults["AutoAddNewBrands"]);
								users.Add(user);
							}
						}
					}
					finally
					{
						if (comm != null)
						{
							comm.Dispose();
						}
					}

					// Sales reps and brands are loaded only after the first reader has been
					// disposed, so the shared connection has no open reader when the next command
					// runs on it.
					foreach (UserDataMgt userobj in users)
					{
						GetUsersToSalesRepInfo(userobj, conn);
						// Brand IDs come through the RemoteDataAccessSQL instance created above,
						// not through the conn used for the sales-rep lookup.
						userobj.BrandIDs = remoteData.GetUsersToBrands(userobj.UserID);
					}
				}

				return users;

			});
		}


		/// <summary>
		/// Returns all machines associated with a local user. Machines represent front desk CP sessions.		
		/// </summary>
		/// <param name="userID">user id</param>
		public clsMachineList GetMachinesAssociatedWithArray(Guid userID)
		{
			// Maps each row of dbo.GetMachinesAssociatedWithArray to a clsMachine purely by
			// ordinal. Ordinals 7 to 9 are not read, and each machine gets its own new
			// clsMachineInfo.
			return m_retry.ExecuteWithRetry(conn =>
			{
				clsMachineList Machines = new clsMachineList();
				clsMachineInfo MachineInfo = null;
				clsMachine Machine = new clsMachine();
				clsMachine TempMachine = new clsMachine();


				using (SqlCommand comm = new SqlCommand("dbo.GetMachinesAssociatedWithArray", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@userID", userID);
					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						while (sqlResults.Read())
						{
							Machine = new clsMachine();
							MachineInfo = new clsMachineInfo();

							if (!sqlResults.IsDBNull(0))
							{
								Machine.MachineID = sqlResults.GetGuid(0);
							}

							if (!sqlResults.IsDBNull(1))
							{
								Machine.MachineName = sqlResults.GetString(1);
							}

							// MachineInfo is attached only when the serialization column is
							// present; otherwise the machine keeps whatever MachineInfo a new
							// clsMachine starts with.
							if (!sqlResults.IsDBNull(2))
							{
								string Serialization = sqlResults.GetString(2);
								MachineInfo.LoadSerilization(Serialization);
								Machine.MachineInfo = MachineInfo;
							}

							if (!sqlResults.IsDBNull(3))
							{
								Machine.LastUpdated = sqlResults.GetDateTime(3);
							}

							if (!sqlResults.IsDBNull(4))
							{
								// GetDouble needs a SQL float column, and the value is narrowed to
								// float.
								Machine.EstDownloadTime = (float)sqlResults.GetDouble(4);
							}

							if (!sqlResults.IsDBNull(5))
							{
								Machine.AutoloaderStatus = sqlResults.GetInt32(5);
							}

							if (!sqlResults.IsDBNull(6))
							{
								Machine.LastAutoloaderRun = sqlResults.GetDateTime(6);
							}

							if (!sqlResults.IsDBNull(10))
							{
								// GetByte needs a tinyint column; the value is widened to int for
								// CacheRole.
								Machine.CacheRole = (int)sqlResults.GetByte(10);
							}

							if (!sqlResults.IsDBNull(11))
							{
								Machine.AutoloaderLastStarted = sqlResults.GetDateTime(11);
							}

							if (!sqlResults.IsDBNull(12))
							{
								Machine.AutoloaderErrorDetail = sqlResults.GetString(12);
							}
							if (!sqlResults.IsDBNull(13))
							{
								Machine.UpgraderVersion = sqlResults.GetString(13);
							}


							Machines.Add(Machine);

						}
					}
				}
				return Machines;
			});
		}


		/// <summary>
		/// Copies the user data into the given data row.
		/// </summary>
		private void CopyUserToDataRow(UserDataMgt User, DataRow DataRow)
		{
			// Copies UserDataMgt fields onto a Users row. InsertUser passes a new row and
			// UpdateUser an existing one. SecurityXML is not written here, and callers set it and
			// any other extra columns after this returns.
			DataRow["userid"] = User.UserID;
			DataRow["UserName"] = User.UserName;

		  
			// The password is hashed only when the object carries a non-blank one; otherwise the
			// row's Salt and HashedPassword stay as loaded. Password must not be null, because
			// Trim is called on it.
			if (User.Password.Trim() != string.Empty)
			{
                // The plain Password column, when the table has one, is cleared; only the hash
                // is kept.
                if (DataRow.Table.Columns.Contains("Password"))
                {
                    DataRow["Password"] = DBNull.Value;
                }

				byte[] salt;
				// An existing salt is reused, so only the hash changes; a new row has DBNull in
				// Salt and gets a freshly generated salt.
				if  (DataRow["Salt"] == System.DBNull.Value)
				{
					salt = Hash.CreateCenterPointUserPasswordSalt();
				}
				else
				{
					salt = (byte[])DataRow["Salt"];
				}
				DataRow["Salt"] = salt;
				// The hash is computed from that salt and the plain password, and both columns are
				// written together so the stored pair always matches.
				DataRow["HashedPassword"] = Hash.HashCenterPointUserPasswordToBytes(salt, User.Password);
			}

			// LastUpdated and LastDataModified both take User.LastUpdate, so the two columns hold
			// the same value after every save through this method.
			DataRow["LastUpdated"] = User.LastUpdate;
			DataRow["LastDataModified"] = User.LastUpdate;
			DataRow["Email"] = User.Email;

			DataRow["Manufacturer"] = User.Manufacturer;
			DataRow["GroupID"] = User.GroupID;
			DataRow["userFirstName"] = User.FirstName;
			DataRow["userLastName"] = User.LastName;
			DataRow["userPhone"] = User.Phone;
			DataRow["userFax"] = User.Fax;
			DataRow["userAddress1"] = User.Address1;
			DataRow["userAddress2"] = User.Address2;
			DataRow["userCity"] = User.City;
			DataRow["userState"] = User.State;
			DataRow["userZip"] = User.Zipcode;
			// An empty Guid is stored as NULL for SalesRepID, and the same is done for
			// ClientDefaultID below. A null or empty IntegrationID is also stored as NULL.
			if (User.SalesRepID != Guid.Empty)
			{
				DataRow["SalesRepID"] = User.SalesRepID;
			}
			else
			{
				DataRow["SalesRepID"] = DBNull.Value;
			}

			if (!string.IsNullOrEmpty(User.IntegrationID))
			{
				DataRow["IntegrationID"] = User.IntegrationID;
			}
			else
			{
				DataRow["IntegrationID"] = DBNull.Value;
			}
			// Markup values are written as given; unlike UpdateClient, no value such as -1 is
			// turned into NULL here.
			DataRow["MinMarkupPct"] = User.MinMarkupPct;
			DataRow["MaxMarkupPct"] = User.MaxMarkupPct;
			DataRow["MinMarkupAmt"] = User.MinMarkupAmt;
			DataRow["MaxMarkupAmt"] = User.MaxMarkupAmt;
			DataRow["TwoStepMarkupAmt"] = User.TwoStepMarkupAmt;
			DataRow["TwoStepMarkupPct"] = User.TwoStepMarkupPct;
			DataRow["CompanyName"] = User.CompanyName;
			DataRow["CompanyAddress1"] = User.CompanyAddress1;
			DataRow["CompanyAddress2"] = User.CompanyAddress2;
			DataRow["CompanyAddress3"] = User.CompanyAddress3;
			DataRow["CompanyCity"] = User.CompanyCity;
			DataRow["CompanyState"] = User.CompanyState;
			DataRow["CompanyFax"] = User.CompanyFax;
			DataRow["CompanyPhone"] = User.CompanyPhone;
			DataRow["CompanyZip"] = User.CompanyZip;
			DataRow["CompanyEmail"] = User.CompanyEmail;
			DataRow["markupdisplaytype"] = User.MarkupDisplayType;
			DataRow["Custom1"] = User.CustomField1;
			DataRow["Custom2"] = User.CustomField2;
			DataRow["Custom3"] = User.CustomField3;
			DataRow["Custom4"] = User.CustomField4;
			DataRow["Custom5"] = User.CustomField5;

			if (User.ClientDefaultID != Guid.Empty)
			{
				DataRow["ClientDefaultID"] = User.ClientDefaultID;
			}
			else
			{
				DataRow["ClientDefaultID"] = DBNull.Value;
			}

			DataRow["DealerAdmin"] = User.DealerAdmin;
			DataRow["UserNamePrefix"] = User.UserNamePrefix;
			DataRow["RemoteSQLServerID"] = User.RemoteServerID;
			DataRow["FullName"] = User.FullName;
			// DateTime.MaxValue is stored as NULL, which reverses what GetUserInfo does when it
			// reads a NULL date.
			if (User.PasswordExpirationDate == DateTime.MaxValue)
			{
				DataRow["PasswordExpirationDate"] = DBNull.Value;
			}
			else
			{
				DataRow["PasswordExpirationDate"] = User.PasswordExpirationDate;
			}
			DataRow["ContactID"] = User.ContactID;
			DataRow["ContactName"] = User.ContactName;
			// Engineer is derived from the user's security XML text and not taken from a property;
			// SecurityXML must therefore not be null here.
			DataRow["Engineer"] = IsEngineer(User.SecurityXML);
			DataRow["UserContext"] = User.UserContext;
			DataRow["TwoStep"] = User.TwoStep;
			DataRow["CellPhone"] = User.CellPhoneNumber;
			DataRow["ManufacturerRestrictedClients"] = User.ManufacturerRestrictedClients;
			DataRow["AutoAddNewBrands"] = User.AutoAddNewBrands;

			// Status is written last, straight from UserStatus.
			DataRow["Status"] = User.UserStatus;
		}

		/// <summary>
		/// Builds the SecurityXML to store for a user. It reads the group's security XML inside the
		/// caller's transaction, drops user settings that repeat the group's, and adds a 0 entry
		/// for each group grant the user lacks. Returns the rebuilt XML string.
		/// </summary>
		private string UpdateUserSecurity(UserDataMgt User, SqlConnection SqlConn, SqlTransaction trans)
		{
			// Stays empty when the group has no row or its XML is NULL; the parser then receives
			// an empty string for the group side.
			string groupSecurityXML = "";
			SqlCommand comm1 = new SqlCommand(
				"SELECT Groups.groupSecurityXML FROM Groups WHERE Groups.GroupID = @GroupID", SqlConn, trans);
			try
			{
				comm1.CommandType = System.Data.CommandType.Text;
				comm1.Parameters.AddWithValue("@GroupID", User.GroupID);

				// Only the first row is read; GroupID selects a single group.
				using (SqlDataReader result1 = comm1.ExecuteReader())
				{
					if (result1.Read())
					{
						if (!result1.IsDBNull(0))
						{
							groupSecurityXML = result1.GetString(0);
						}
					}
				}
			}
			finally
			{
				if (comm1 != null)
					comm1.Dispose();
			}

			// Remove all permissions not specified for this user
			SecurityAttributeList groupSecurityAttributes = UserSecurityParser.ParseSecurityXML(groupSecurityXML, false);
			SecurityAttributeList userSecurityAttributes = UserSecurityParser.ParseSecurityXML(User.SecurityXML, true);
			// For each group attribute: a user entry with the same name and value is removed; one
			// with a different value is kept as an override; a missing one is added with value 0
			// when the group value is 1. Example: group {A=1, B=0, C=1} and user {A=1, B=1} give
			// {B=1, C=0}.
			for (int i = 0; i < groupSecurityAttributes.Count; i++)
			{
				SecurityAttribute groupSecurityAttribute = groupSecurityAttributes[i];
				bool found = false;
				for (int j = 0; j < userSecurityAttributes.Count; j++)
				{
					// found is reset for every candidate, but each path that sets it to true also
					// breaks. After the loop it therefore tells whether a same-name attribute was
					// met; with an empty user list it stays false.
					found = false;
					SecurityAttribute userSecurityAttribute = userSecurityAttributes[j];
					if (groupSecurityAttribute.Name == userSecurityAttribute.Name)
					{
						found = true;
						if (groupSecurityAttribute.Value != userSecurityAttribute.Value)
						{
							break;
						}
						else
						{
							// Removing at index j leaves the iteration undisturbed, because the
							// loop breaks straight after the removal.
							userSecurityAttributes.RemoveAt(j);
							break;
						}
					}
				}
				if (!found)
				{
					// A group attribute with value 0 that the user lacks adds nothing, so only
					// group grants produce explicit 0 entries.
					if (groupSecurityAttribute.Value == 1)
					{
						SecurityAttribute newAttribute = new SecurityAttribute(groupSecurityAttribute.Name, 0);
						userSecurityAttributes.Add(newAttribute);
					}
				}
			}
			// convert back to a string
			return UserSecurityParser.CreateSecurityXML(userSecurityAttributes);
		}

		/// <summary>
		/// Insert a new user into the SQL database. Assumes that user ID was generated by app.
		/// </summary>
		/// <param name="newUser">New user data.</param>
		/// <returns>Database access return code</returns>
		public ReturnCodes InsertUser(UserDataMgt newUser)
		{
			// Inserts one Users row through a DataSet and a command builder, then runs the steps
			// that follow the insert. Every command is enlisted in the helper's transaction.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (var remoteDataAccessSql = GetRemoteDataAccessSQL())
				{
					// WHERE 1=0 returns no rows, only the table schema, so the adapter learns the
					// columns for the command builder to generate the INSERT.
					using (SqlCommand comm = new SqlCommand("SELECT Users.* FROM Users WHERE 1=0", conn, trans))
					{
						SqlDataAdapter adapter = new SqlDataAdapter(comm);
						SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
						DataSet dataTable = new DataSet();
						// AddWithKey also loads primary-key information into the empty table.
						adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
						adapter.Fill(dataTable, "Users");

						DataRow row = dataTable.Tables[0].NewRow();
						// On this new row Salt is DBNull, so CopyUserToDataRow creates a fresh
						// salt whenever a password is supplied.
						CopyUserToDataRow(newUser, row);
						row["QuoteHeaderConfig"] = newUser.QuoteHeaderConfigXML;
						row["bSuperUser"] = newUser.SuperUser;
						// Security is reconciled against the user's group before storing; unlike
						// UpdateUser, this path also sets QuoteHeaderConfig, bSuperUser and
						// userProjects.
						row["SecurityXML"] = UpdateUserSecurity(newUser, conn, trans);
						row["userProjects"] = newUser.UserProjects;
						// LastMsgOfTheDayUpdated is stamped with the server's local time, and only
						// on insert.
						row["LastMsgOfTheDayUpdated"] = DateTime.Now;

						dataTable.Tables[0].Rows.Add(row);
						try
						{
							// The ERP sync and brand links run after the insert. A concurrency
							// error returns DataConcurrencyError instead of Success.
							adapter.Update(dataTable, "Users");
							// m_oAppConfig is dereferenced here, so InsertUser requires a
							// configuration.
							if (m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
							{
								// Rows[0] is the row just added to the empty table; the second
								// argument is false here, while UpdateUser passes true.
								remoteDataAccessSql.SendUserUpdate(dataTable.Tables[0].Rows[0], false);
							}

							// Brand links use the BrandIDs carried on the user object and go
							// through RemoteDataAccessSQL.
							remoteDataAccessSql.AddUsersToBrands(newUser.UserID, newUser.BrandIDs);
						}
						catch (DBConcurrencyException)
						{
							return ReturnCodes.DataConcurrencyError;
						}
					}

				}
				return ReturnCodes.Success;
			});

		}


		public ReturnCodes UpdateUserToClientRelation(UserClientDataList clientList)
		{
			// Sends all client IDs for one user in a single call. The user ID is taken from the
			// first entry, so the entries are expected to belong to the same user. An empty list
			// skips the procedure and still returns Success.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				if (clientList.Count > 0)
				{
					using (SqlCommand comm = new SqlCommand("dbo.UpdateUserToClientRelation", conn, trans))
					{
						comm.CommandType = System.Data.CommandType.StoredProcedure;
						comm.CommandTimeout = 900;
						string clientIDs = "";
						for (int i = 0; i < clientList.Count; i++)
						{
							// Each ID is followed by a comma, so the string always ends in one:
							// two clients give "id1,id2,".
							clientIDs += clientList[i].ClientID.ToString() + ",";
						}
						comm.Parameters.AddWithValue("@userID", clientList[0].UserID);
						comm.Parameters.AddWithValue("@clientIDs", clientIDs);
						comm.ExecuteNonQuery();
					}
				}

				return ReturnCodes.Success;
			});

		}


		/// <summary>
		/// Delete a client from the Clients table.
		/// </summary>
		/// <param name="ClientID">ID of client to remove.</param>
		/// <returns>Return status code.</returns>
		public ReturnCodes DeleteClient(Guid ClientID)
		{
			// Deletes the client's UsersToClients links first and the Clients row second, both in
			// the same transaction, so no link rows remain when the parent row goes.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand comm1 = new SqlCommand(
					"SELECT UsersToClients.* FROM UsersToClients WHERE UsersToClients.clientid = @ClientID", conn, trans))
				{
					comm1.Parameters.AddWithValue("@ClientID", ClientID);
					// The command builder derives DELETE commands from this SELECT; each loaded
					// row marked Deleted becomes one DELETE when Update runs.
					SqlDataAdapter adapter1 = new SqlDataAdapter(comm1);
					SqlCommandBuilder builder1 = new SqlCommandBuilder(adapter1);
					DataSet dataTable1 = new DataSet();
					adapter1.Fill(dataTable1, "UsersToClients");

					// Mark all user relations as deleted
					for (int i = 0; i < dataTable1.Tables[0].Rows.Count; i++)
					{
						// Deleting by index in a forward loop works here because Delete only marks
						// each row; the rows stay in the collection until the adapter's update
						// accepts the changes.
						dataTable1.Tables[0].Rows[i].Delete();
					}

					try
					{
						// A DBConcurrencyException returns DataConcurrencyError from inside the lambda
						// instead of throwing.
						adapter1.Update(dataTable1, "UsersToClients");
					}
					catch (DBConcurrencyException)
					{
						return ReturnCodes.DataConcurrencyError;
					}
				}

				// Only ClientID is selected, which is all the generated DELETE needs to find the
				// row.
				using (SqlCommand comm2 = new SqlCommand(
					"SELECT Clients.ClientID FROM Clients WHERE ClientID = @ClientID", conn, trans))
				{
					comm2.Parameters.AddWithValue("@ClientID", ClientID);
					SqlDataAdapter adapter2 = new SqlDataAdapter(comm2);
					SqlCommandBuilder builder2 = new SqlCommandBuilder(adapter2);
					DataSet dataTable2 = new DataSet();
					adapter2.Fill(dataTable2, "Clients");

					// Mark the client as deleted
					for (int i = 0; i < dataTable2.Tables[0].Rows.Count; i++)
					{
						dataTable2.Tables[0].Rows[i].Delete();
					}

					try
					{
						adapter2.Update(dataTable2, "Clients");
					}
					catch (DBConcurrencyException)
					{
						return ReturnCodes.DataConcurrencyError;
					}
				}

				return ReturnCodes.Success;
			});

		}

		/// <summary>
		/// Delete a user from the Users & UsersToClients tables.
		/// </summary>
		/// <param name="userID">ID of user.</param>
		/// <returns>Return status code.</returns>
		public ReturnCodes DeleteUser(Guid userID)
		{
			// Same two-step delete as DeleteClient: the user's UsersToClients links first, then
			// the Users row. After the Users delete succeeds, an ERP delete notice is sent when
			// sync is enabled. A user ID with no rows deletes nothing and returns Success.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand comm1 = new SqlCommand(
					"SELECT UsersToClients.* FROM UsersToClients WHERE UsersToClients.userid = @UserID", conn, trans))
				{
					comm1.Parameters.AddWithValue("@UserID", userID);
					SqlDataAdapter adapter1 = new SqlDataAdapter(comm1);
					SqlCommandBuilder builder1 = new SqlCommandBuilder(adapter1);
					DataSet dataTable1 = new DataSet();
					adapter1.Fill(dataTable1, "UsersToClients");

					// Mark all client relations as deleted
					for (int i = 0; i < dataTable1.Tables[0].Rows.Count; i++)
					{
						dataTable1.Tables[0].Rows[i].Delete();
					}

					try
					{
						adapter1.Update(dataTable1, "UsersToClients");
					}
					catch (DBConcurrencyException)
					{
						return ReturnCodes.DataConcurrencyError;
					}
				}

				using (SqlCommand comm2 = new SqlCommand(
					"SELECT Users.* FROM Users WHERE Users.userid = @UserID", conn, trans))
				{
					comm2.Parameters.AddWithValue("@UserID", userID);
					SqlDataAdapter adapter2 = new SqlDataAdapter(comm2);
					SqlCommandBuilder builder2 = new SqlCommandBuilder(adapter2);
					DataSet dataTable2 = new DataSet();
					adapter2.Fill(dataTable2, "Users");

					// Mark all users as deleted
					for (int i = 0; i < dataTable2.Tables[0].Rows.Count; i++)
					{
						dataTable2.Tables[0].Rows[i].Delete();
					}

					try
					{
						adapter2.Update(dataTable2, "Users");
						// m_oAppConfig is dereferenced here, so DeleteUser requires a
						// configuration.
						if (m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
						{
							using (var dbProvider = GetRemoteDataAccessSQL())
							{
								// The notice goes through a new RemoteDataAccessSQL built from the
								// connection string, not through conn.
								dbProvider.SendUserDelete(userID);
							}
						}
					}
					catch (DBConcurrencyException)
					{
						return ReturnCodes.DataConcurrencyError;
					}
				}

				return ReturnCodes.Success;
			});

		}

		public ReturnCodes UpdateClient(ClientData updateClients)
		{
			// Upserts one client. It loads the Clients row by ClientID, or builds a new one when
			// none exists, then copies every field from the ClientData. After the row is saved
			// through the command builder, it saves two-step companies and quoting preferences and
			// touches the timestamps of attached users. All steps run in one transaction.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				bool clientAlreadyExists = false;
				DataRow row;

				using (SqlCommand comm = new SqlCommand(
					"SELECT Clients.* FROM Clients WHERE Clients.ClientID = @ClientID", conn, trans))
				{
					comm.Parameters.AddWithValue("@ClientID", updateClients.ClientID);
					SqlDataAdapter adapter = new SqlDataAdapter(comm);
					SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
					DataSet dataTable = new DataSet();
					adapter.Fill(dataTable, "Clients");

					// Only the first row is used, since ClientID selects a single client.
					if (dataTable.Tables[0].Rows.Count > 0)
					{
						row = dataTable.Tables[0].Rows[0];
						clientAlreadyExists = true;
					}
					else
					{
						row = dataTable.Tables[0].NewRow();
						// A new row gets its key here, before the field copy, so the INSERT
						// carries the caller's ClientID.
						row["ClientID"] = updateClients.ClientID;
						clientAlreadyExists = false;
					}

					#region Updated data to Client table
					// Store updated data to client table
					if (updateClients.ClientName != null && updateClients.ClientName.Length > 0)
					{
						row["ClientName"] = updateClients.ClientName;
					}
					else
					{
						row["ClientName"] = DBNull.Value;
					}
					// As with ClientName, a null or empty string is stored as NULL, so clearing a
					// field in the ClientData clears the column; the same rule covers each
					// optional text column in this block.
					if (updateClients.BillName != null && updateClients.BillName.Length > 0)
					{
						row["BillName"] = updateClients.BillName;
					}
					else
					{
						row["BillName"] = DBNull.Value;
					}
					if (updateClients.BillTo != null && updateClients.BillTo.Length > 0)
					{
						row["BillTo"] = updateClients.BillTo;
					}
					else
					{
						row["BillTo"] = DBNull.Value;
					}
					if (updateClients.BillAddress1 != null && updateClients.BillAddress1.Length > 0)
					{
						row["BillAddress1"] = updateClients.BillAddress1;
					}
					else
					{
						row["BillAddress1"] = DBNull.Value;
					}
					if (updateClients.BillAddress2 != null && updateClients.BillAddress2.Length > 0)
					{
						row["BillAddress2"] = updateClients.BillAddress2;
					}
					else
					{
						row["BillAddress2"] = DBNull.Value;
					}
					if (updateClients.BillAddress3 != null && updateClients.BillAddress3.Length > 0)
					{
						row["BillAddress3"] = updateClients.BillAddress3;
					}
					else
					{
						row["BillAddress3"] = DBNull.Value;
					}
					if (updateClients.BillCity != null && updateClients.BillCity.Length > 0)
					{
						row["BillCity"] = updateClients.BillCity;
					}
					else
					{
						row["BillCity"] = DBNull.Value;
					}
					if (updateClients.BillState != null && updateClients.BillState.Length > 0)
					{
						row["BillState"] = updateClients.BillState;
					}
					else
					{
						row["BillState"] = DBNull.Value;
					}
					if (updateClients.BillZip != null && updateClients.BillZip.Length > 0)
					{
						row["BillZip"] = updateClients.BillZip;
					}
					else
					{
						row["BillZip"] = DBNull.Value;
					}
					if (updateClients.BillCountry != null && updateClients.BillCountry.Length > 0)
					{
						row["BillCountry"] = updateClients.BillCountry;
					}
					else
					{
						row["BillCountry"] = DBNull.Value;
					}
					if (updateClients.BillPhone != null && updateClients.BillPhone.Length > 0)
					{
						row["BillPhone"] = updateClients.BillPhone;
					}
					else
					{
						row["BillPhone"] = DBNull.Value;
					}
					if (updateClients.BillFax != null && updateClients.BillFax.Length > 0)
					{
						row["BillFax"] = updateClients.BillFax;
					}
					else
					{
						row["BillFax"] = DBNull.Value;
					}
					if (updateClients.IntegrationID != null && updateClients.IntegrationID.Length > 0)
					{
						row["IntegrationID"] = updateClients.IntegrationID;
					}
					else
					{
						row["IntegrationID"] = DBNull.Value;
					}
					if (updateClients.ExtraData != null && updateClients.ExtraData.Length > 0)
					{
						row["ExtraData"] = updateClients.ExtraData;
					}
					else
					{
						row["ExtraData"] = DBNull.Value;
					}
					// A markup value of exactly -1 is stored as NULL; any other value, including
					// 0, is stored as given.
					if (updateClients.MinMarkupPct != -1)
					{
						row["MinMarkupPct"] = updateClients.MinMarkupPct;
					}
					else
					{
						row["MinMarkupPct"] = DBNull.Value;
					}
					if (updateClients.MaxMarkupPct != -1)
					{
						row["MaxMarkupPct"] = updateClients.MaxMarkupPct;
					}
					else
					{
						row["MaxMarkupPct"] = DBNull.Value;
					}
					if (updateClients.MinMarkupAmt != -1)
					{
						row["MinMarkupAmt"] = updateClients.MinMarkupAmt;
					}
					else
					{
						row["MinMarkupAmt"] = DBNull.Value;
					}
					if (updateClients.MaxMarkupAmt != -1)
					{
						row["MaxMarkupAmt"] = updateClients.MaxMarkupAmt;
					}
					else
					{
						row["MaxMarkupAmt"] = DBNull.Value;
					}

					// MarkupType is always written; there is no NULL case for it.
					row["MarkupType"] = updateClients.MarkupType;
					if (updateClients.clientSecurityXML != null && updateClients.clientSecurityXML.Length > 0)
					{
						row["clientSecurityXML"] = updateClients.clientSecurityXML;
					}
					else
					{
						row["clientSecurityXML"] = DBNull.Value;
					}
					if (updateClients.Comment != null && updateClients.Comment.Length > 0)
					{
						row["Comment"] = updateClients.Comment;
					}
					else
					{
						row["Comment"] = DBNull.Value;
					}
					if (updateClients.ClientTerms != null && updateClients.ClientTerms.Length > 0)
					{
						row["ClientTerms"] = updateClients.ClientTerms;
					}
					else
					{
						row["ClientTerms"] = DBNull.Value;
					}
					// CreditHold and NeedsAttention are stored as 0 or 1 integers, while
					// HasCreditLimit is written as the bool itself.
					row["CreditHold"] = Convert.ToInt32(updateClients.CreditHold);
					row["NeedsAttention"] = Convert.ToInt32(updateClients.NeedsAttention);
					row["CreditLimit"] = updateClients.CreditLimit;
					row["HasCreditLimit"] = updateClients.ClientHasCreditLimit;
					row["ProductionPriority"] = updateClients.ProductionPriority;
					if (updateClients.Email != null && updateClients.Email.Length > 0)
					{
						row["Email"] = updateClients.Email;
					}
					else
					{
						row["Email"] = DBNull.Value;
					}
					// Convert.ToInt16 throws OverflowException for values outside -32768 to 32767,
					// which aborts the whole update.
					row["DealerClientType"] = Convert.ToInt16(updateClients.DealerClientType);
					row["CreditCardType"] = Convert.ToInt16(updateClients.CreditCardType);
                    if (updateClients.CreditCardNumber != null && updateClients.CreditCardNumber.Length > 0)
                    {
                        // FromBase64String reverses the encoding done by GetClientInfoArray. Text
                        // that is not valid Base64 throws FormatException and aborts the update.
                        row["CreditCardNumberEnc"] = Convert.FromBase64String(updateClients.CreditCardNumber);
                    }
                    else
                    {
                        row["CreditCardNumberEnc"] = DBNull.Value;
                    }
					if (updateClients.CreditCardExpirationDate != null && updateClients.CreditCardExpirationDate.Length > 0)
					{
						row["CreditCardExpirationDate"] = updateClients.CreditCardExpirationDate;
					}
					else
					{
						row["CreditCardExpirationDate"] = DBNull.Value;
					}
					if (!string.IsNullOrEmpty(updateClients.CreditCardNameOnCard))
					{
						row["CreditCardNameOnCard"] = updateClients.CreditCardNameOnCard;
					}
					else
					{
						row["CreditCardNameOnCard"] = DBNull.Value;
					}
					if (!string.IsNullOrEmpty(updateClients.CreditCardStreetAddress))
					{
						row["CreditCardStreetAddress"] = updateClients.CreditCardStreetAddress;
					}
					else
					{
						row["CreditCardStreetAddress"] = DBNull.Value;
					}
					if (!string.IsNullOrEmpty(updateClients.CreditCardZipCode))
					{
						row["CreditCardZipCode"] = updateClients.CreditCardZipCode;
					}
					else
					{
						row["CreditCardZipCode"] = DBNull.Value;
					}
					// This flag is always written as given.
					row["EnableAutoGenerateSentQuoteXMLFile"] = updateClients.EnableAutoGenerateSentQuoteXMLFile;

					// A new row joins the table only now, after all fields are set; an existing
					// row is already in the table and is changed in place.
					if (!clientAlreadyExists)
					{
						dataTable.Tables[0].Rows.Add(row);
					}
					try
					{
						adapter.Update(dataTable, "Clients");
					}
					catch (DBConcurrencyException)
					{
						return ReturnCodes.DataConcurrencyError;
					}
				}
				#endregion

				// Companies and preferences are saved after the Clients row and share the
				// transaction. The method's return code is the one from the timestamp update.
				SaveCompanies(updateClients.ClientID, updateClients.Company, conn, trans);
                UpdateClientPreferences(updateClients.ClientID, updateClients.SerializedQuotingPreferences, conn, trans);
				//Update the user timestamps
				return UpdateUserTimeStamps(updateClients.ClientID, conn, trans);
			});

		}


		public ReturnCodes RemoveAllUserToClientRelation(UserDataMgt deleteUserClient)
		{
			// Removes every client link of the user through one stored procedure. Returns Success
			// unless the procedure throws.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand comm = new SqlCommand("dbo.RemoveAllUserToClientRelation", conn, trans))
				{
					//Update the DB
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@userID", deleteUserClient.UserID);
					comm.ExecuteNonQuery();
				}

				return ReturnCodes.Success;
			});

		}


		/// <summary>
		/// Update the data for a specific user.
		/// </summary>
		/// <param name="updateUser">User's updated data.</param>
		/// <returns>Return status code.</returns>
		public ReturnCodes UpdateUser(UserDataMgt updateUser)
		{
			// Overwrites the user's stored row from the UserDataMgt and saves it. Then, in order,
			// it runs the ERP sync (when enabled), brand links, sales-rep links and supported
			// users. ret starts as UpdateFailed and takes the value from UpdateUsersToSalesRep, so
			// Success depends on reaching that step.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				ReturnCodes ret = ReturnCodes.UpdateFailed;

				using (var remoteDataAccessSql = GetRemoteDataAccessSQL())
				{
					using (SqlCommand comm = new SqlCommand(
						"SELECT Users.* FROM Users WHERE Users.userid = @UserID", conn, trans))
					{
						comm.Parameters.AddWithValue("@UserID", updateUser.UserID);
						SqlDataAdapter adapter = new SqlDataAdapter(comm);
						SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
						DataSet dataTable = new DataSet();

						adapter.Fill(dataTable, "Users");

						// Rows[0] assumes the user exists; with no matching row it throws
						// IndexOutOfRangeException instead of returning a code.
						CopyUserToDataRow(updateUser, dataTable.Tables[0].Rows[0]);
						// SecurityXML is recomputed after the copy. QuoteHeaderConfig, bSuperUser
						// and userProjects are not touched, so their stored values stay.
						dataTable.Tables[0].Rows[0]["SecurityXML"] = UpdateUserSecurity(updateUser, conn, trans);

						// -1 is written as NULL for both default IDs; any other value is stored as
						// given.
						if (updateUser.WindowStoreDefaultID == -1)
						{
							dataTable.Tables[0].Rows[0]["WindowStoreDefaultID"] = DBNull.Value;
						}
						else
						{
							dataTable.Tables[0].Rows[0]["WindowStoreDefaultID"] = updateUser.WindowStoreDefaultID;
						}

						if (updateUser.BusinessSegmentDefaultID == -1)
						{
							dataTable.Tables[0].Rows[0]["BusinessSegmentDefaultID"] = DBNull.Value;
						}
						else
						{
							dataTable.Tables[0].Rows[0]["BusinessSegmentDefaultID"] = updateUser.BusinessSegmentDefaultID;
						}

						try
						{
							adapter.Update(dataTable, "Users");
							// m_oAppConfig is dereferenced here, so UpdateUser requires a
							// configuration.
							if (m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
							{
								remoteDataAccessSql.SendUserUpdate(dataTable.Tables[0].Rows[0], true);
							}

							remoteDataAccessSql.AddUsersToBrands(updateUser.UserID, updateUser.BrandIDs);
							// Sales-rep and supported-user saves receive conn and trans, so they
							// run on the same connection and transaction as the Users update.
							ret = UpdateUsersToSalesRep(updateUser.UserID, updateUser.SalesRepIDs, conn, trans);
							SaveSupportedUsersForUser(updateUser.SupportedUsers, updateUser.UserID, conn, trans);
						}
						catch (DBConcurrencyException)
						{
							return ReturnCodes.DataConcurrencyError;
						}
					}
				}

				return ret;
			});

		}


		/// <summary>
		/// Update password and name data for a specific user.
		/// </summary>
		/// <param name="updateUser">User's updated data.</param>
		/// <returns>Return status code.</returns>
		public ReturnCodes UpdateSelf(UserDataMgt updateUser)
		{
			// Updates only the profile fields a user edits on their own record, plus lastUpdate,
			// through dbo.UpdateSelf; no password, group or security values are sent. A null
			// property becomes a parameter with a null Value, which SQL Server treats as not
			// supplied, so that parameter needs a default in the procedure.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand cmd = new SqlCommand("dbo.UpdateSelf", conn, trans))
				{
					//Update the database

					cmd.CommandType = System.Data.CommandType.StoredProcedure;
					cmd.Parameters.AddWithValue("@userID", updateUser.UserID);
					cmd.Parameters.AddWithValue("@lastUpdate", updateUser.LastUpdate);
					cmd.Parameters.AddWithValue("@email", updateUser.Email);
					cmd.Parameters.AddWithValue("@firstName", updateUser.FirstName);
					cmd.Parameters.AddWithValue("@lastName", updateUser.LastName);
					cmd.Parameters.AddWithValue("@phone", updateUser.Phone);
					cmd.Parameters.AddWithValue("@fax", updateUser.Fax);
					cmd.Parameters.AddWithValue("@address1", updateUser.Address1);
					cmd.Parameters.AddWithValue("@address2", updateUser.Address2);
					cmd.Parameters.AddWithValue("@city", updateUser.City);
					cmd.Parameters.AddWithValue("@state", updateUser.State);
					cmd.Parameters.AddWithValue("@zipCode", updateUser.Zipcode);
					cmd.Parameters.AddWithValue("@fullName", updateUser.FullName);
					cmd.Parameters.AddWithValue("@CellPhone", updateUser.CellPhoneNumber);
					cmd.ExecuteNonQuery();
				}


				return ReturnCodes.Success;
			});

		}

		public ReturnCodes UpdateUserCacheOptions(Guid UserID, Guid MachineID, string sZippedCacheSerialization)
		{
			// The cache serialization arrives Base64-encoded and is decoded to bytes before
			// storing; GetUserCacheOptions encodes the stored bytes back to Base64. Invalid Base64
			// throws FormatException before the procedure runs.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				string CommandText = "UpdateUserCacheOptions";

				ReturnCodes Result = ReturnCodes.Success;

				using (SqlCommand Command = new SqlCommand(CommandText, conn, trans))
				{
					Command.CommandType = System.Data.CommandType.StoredProcedure;
					Command.Parameters.AddWithValue("@UserID", UserID);
					Command.Parameters.AddWithValue("@MachineID", MachineID);
					Command.Parameters.AddWithValue("@ZippedCacheSerialization", System.Convert.FromBase64String(sZippedCacheSerialization));
					Command.ExecuteNonQuery();
				}

				return Result;
			});

		}

		public string GetUserCacheOptions(Guid UserID, Guid MachineID)
		{
			// Reads only the first row; returns an empty string when no row exists or
			// CacheOptionsComp is NULL.
			return m_retry.ExecuteWithRetry(conn =>
			{

				string result = string.Empty;

				using (SqlCommand comm = new SqlCommand("GetUserCacheOptions", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@UserID", UserID);
					comm.Parameters.AddWithValue("@MachineID", MachineID);

					using (SqlDataReader results = comm.ExecuteReader())
					{
						if (results.Read())
						{
							if (results["CacheOptionsComp"] != System.DBNull.Value)
							{
								result = System.Convert.ToBase64String((byte[])results["CacheOptionsComp"]);
							}
						}
					}
				}

				return result;
			});

		}
		public ReturnCodes UpdateUserRemotingOptions(Guid UserID, int RemoteServerID)
		{
			// Stores the remote server ID for the user through one procedure call and returns
			// Success unless it throws.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand comm = new SqlCommand("dbo.UpdateUserRemotingOptions", conn, trans))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@userID", UserID);
					comm.Parameters.AddWithValue("@remoteServerID", RemoteServerID);
					comm.ExecuteNonQuery();
				}

				return ReturnCodes.Success;
			});

		}

		#region Retrieve a list of Client assoicated with the provided user list
		public UserClientDataList GetClientListForUser(Guid userID, bool isManufacturer)
		{
			// The procedure returns a different column layout depending on isManufacturer, and the
			// two branches below read different ordinals.
			return m_retry.ExecuteWithRetry(conn =>
			{
				UserClientDataList clientList;

				using (SqlCommand comm = new SqlCommand("dbo.GetClientListForUser", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@userID", userID);
					comm.Parameters.AddWithValue("@isManufacturer", isManufacturer);

					using (SqlDataReader result = comm.ExecuteReader())
					{
						clientList = new UserClientDataList();
						UserClientData data = new UserClientData();
						while (result.Read())
						{
							data = new UserClientData();
							if (isManufacturer)
							{
								// Manufacturer rows carry no user column, so the requested userID
								// is filled in. Ordinal 2 is not read, and ordinal 3, when
								// present, is appended to the name: "East Yard" and "17" give
								// "East Yard - 17".
								data.UserID = userID;
								data.ClientID = result.GetGuid(0);
								if (!result.IsDBNull(1))
								{
									data.clientName = result.GetString(1);
								}
								if (!result.IsDBNull(3))
								{
									data.clientName = data.clientName + " - " + result.GetString(3);
								}
								// Manufacturer entries get a fixed, empty security element instead
								// of any stored client security.
								data.SecurityXML = "<ZALDETIASecurity />";
							}
							else
							{
								// Non-manufacturer rows read user ID, client ID, name and security
								// by ordinal without DBNull checks, so those columns must never be
								// NULL.
								data.UserID = result.GetGuid(0);
								data.ClientID = result.GetGuid(1);
								data.clientName = result.GetString(2);
								if (result["ClientNumber"] != System.DBNull.Value)
								{
									data.clientName = data.clientName + " - " + (string)result["ClientNumber"];
								}
								data.SecurityXML = result.GetString(3);
							}

							// NULL NeedsAttention, Status and FulfillmentType map to false, false
							// and 0.
							if (result["NeedsAttention"] != System.DBNull.Value)
							{
								data.NeedsAttention = Convert.ToBoolean(result["NeedsAttention"]);
							}
							else
							{
								data.NeedsAttention = false;
							}

							if (result["Status"] != System.DBNull.Value)
							{
								// Status becomes a bool, so any nonzero status marks the client
								// inactive.
								data.IsInactive = Convert.ToBoolean(result["Status"]);
							}
							else
							{
								data.IsInactive = false;
							}

							if (result["FulfillmentType"] != System.DBNull.Value)
							{
								// Convert.ToInt16 runs first, so values outside the short range
								// throw before widening to int.
								data.FulfillmentType = (int)Convert.ToInt16(result["FulfillmentType"]);
							}
							else
							{
								data.FulfillmentType = 0;
							}

							clientList.Add(data);
						}
					}
				}

				return clientList;
			});

		}
		#endregion



		#region other
		/// <summary>
		/// Returns the users associated with the given user.
		/// </summary>
		/// <returns>List of users.</returns>
		public UserDataMgtList GetUsersAssociatedWith(Guid userID, bool isManufacturer)
		{
			// Passes no name patterns, no group filter and ActiveOnly false to the full overload.
			return GetUsersAssociatedWith(userID, isManufacturer, null, null, null, Guid.Empty, false);
		}

		/// <summary>
		/// Builds a SQL statement and returns the users associated with the given user that match the given patterns.
		/// </summary>
		/// <returns>List of users.</returns>
		public UserDataMgtList GetUsersAssociatedWith(Guid userID, bool isManufacturer, string UserNamePattern, string FullNamePattern, string CompanyNamePattern, Guid GroupID, bool ActiveOnly)
		{
			// Builds the SQL text once, outside the retry delegate, and runs it inside; all
			// filters are bound as parameters except the company ID list and the dealer prefix
			// length.
			UserDataMgtList tempList = new UserDataMgtList();
			// Pattern parameters are NVarChar when the database is detected as I18N-enabled,
			// otherwise VarChar.
			SqlDbType patternType = DetermineI18NStatus.I18NEnabled(m_sDBConnection) ? SqlDbType.NVarChar : SqlDbType.VarChar; 

			// The caller's two-step companies are fetched first; a non-empty list limits the
			// non-manufacturer query to users linked to those companies.
			UserToTwoStepCompanyList companyIDs = GetTwoStepCompaniesForUser(userID); 

			// Null patterns are turned into empty strings before SQLHelper converts them.
			if (UserNamePattern == null)
			{
				UserNamePattern = "";
			}
			if (FullNamePattern == null)
			{
				FullNamePattern = "";
			}
			if (CompanyNamePattern == null)
			{
				CompanyNamePattern = "";
			}
			// Each pattern is converted by SQLHelper into the value bound to LIKE; an empty result
			// leaves that filter out of the WHERE clause.
			string SQLUserNamePattern = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(UserNamePattern);
			string SQLFullNamePattern = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(FullNamePattern);
			string SQLCompanyNamePattern = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(CompanyNamePattern);
			System.Text.StringBuilder SQLStatement = new System.Text.StringBuilder();

			if (isManufacturer)
			{
				// Manufacturer view: every other user whose group security level is at most the
				// caller's own group's level, regardless of client links.
				SQLStatement.Append("SELECT Users.userid, Users.UserName, Users.userFirstName, Users.userLastName, Users.CompanyName, Groups.groupSecurityLevel, Users.Status ,Users.Salt, Users.HashedPassword ,Users.Manufacturer, Users.RemoteSQLServerID ");
				SQLStatement.Append("FROM Users ");
				SQLStatement.Append("INNER JOIN Groups ON Users.GroupId = Groups.groupId ");
				SQLStatement.Append("WHERE Users.userid <> @UserID AND Groups.groupSecurityLevel <= ");
				SQLStatement.Append("(SELECT Groups.groupSecurityLevel FROM Groups WHERE Groups.groupId = (SELECT GroupId FROM Users WHERE Users.userid = @UserID)) ");
				if (SQLUserNamePattern != null && SQLUserNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND Users.UserName LIKE @UserNamePattern ");
				}
				if (SQLFullNamePattern != null && SQLFullNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND ISNULL(Users.UserFirstName, '') + ' ' + ISNULL(Users.UserLastName,'') LIKE @FullNamePattern ");
				}
				if (SQLCompanyNamePattern != null && SQLCompanyNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND ISNULL(Users.CompanyName,'') LIKE @CompanyNamePattern ");
				}
				if (GroupID != Guid.Empty)
				{
					SQLStatement.Append(" AND Users.GroupID = @GroupID ");
				}
				if (ActiveOnly)
				{
					SQLStatement.Append(" AND (Status <> 1 OR Status Is NULL)");
				}
				SQLStatement.Append(" ORDER BY Users.UserName");
			}
			else
			{
				// Non-manufacturer view: users who share at least one client with the caller,
				// found by joining UsersToClients twice. The caller is excluded and group levels
				// above the caller's are dropped; DISTINCT keeps one row for a user who shares
				// several clients.
				if (companyIDs.Count > 0)
				{
                    // The company IDs are formatted for SQL Server and spliced into the IN (...)
                    // list as text rather than bound as parameters.
                    string dbCompanyIDs = companyIDs.GetTwoStepCompanyIDsForSQL(DataProviderType.SqlServer);
					SQLStatement.Append("SELECT DISTINCT UTC.userid, UTC.UserName, UTC.userFirstName, UTC.userLastName, UTC.CompanyName, UTC.groupSecurityLevel, UTC.GroupID, UTC.Status ,UTC.Salt, UTC.HashedPassword ,UTC.Manufacturer, UTC.RemoteSQLServerID ");
					SQLStatement.Append("FROM (SELECT UG.*, UsersToClients.ClientID ");
					SQLStatement.Append("FROM (SELECT Users.*, Groups.groupSecurityLevel ");
					SQLStatement.Append("FROM Users INNER JOIN Groups ON Users.GroupId = Groups.groupId INNER JOIN UsersToTwoStepCompanies ON UsersToTwoStepCompanies.UserID = Users.UserID AND UsersToTwoStepCompanies.TwoStepCompanyID IN(" + dbCompanyIDs + ")) AS UG ");
					SQLStatement.Append("INNER JOIN UsersToClients  ON UG.userid = UsersToClients.userid) AS UTC ");
					SQLStatement.Append("INNER JOIN (SELECT Clients.ClientID, UsersToClients.userid, Clients.ClientName ");
					SQLStatement.Append("FROM Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID ");
					SQLStatement.Append("WHERE (userid = @UserID)) AS UTC2 ON UTC.ClientID = UTC2.ClientID ");
					SQLStatement.Append("WHERE UTC.userid <> @UserID AND UTC.groupSecurityLevel <= ");
					SQLStatement.Append("(SELECT Groups.groupSecurityLevel FROM Groups WHERE Groups.groupId = (SELECT GroupId FROM Users WHERE Users.userid = @UserID)) ");
				}
				else
				{
					SQLStatement.Append("SELECT DISTINCT UTC.userid, UTC.UserName, UTC.userFirstName, UTC.userLastName, UTC.CompanyName, UTC.groupSecurityLevel, UTC.GroupID, UTC.Status ,UTC.Salt, UTC.HashedPassword ,UTC.Manufacturer, UTC.RemoteSQLServerID ");
					SQLStatement.Append("FROM (SELECT UG.*, UsersToClients.ClientID ");
					SQLStatement.Append("FROM (SELECT Users.*, Groups.groupSecurityLevel ");
					SQLStatement.Append("FROM Users INNER JOIN Groups ON Users.GroupId = Groups.groupId) AS UG ");
					SQLStatement.Append("INNER JOIN UsersToClients  ON UG.userid = UsersToClients.userid) AS UTC ");
					SQLStatement.Append("INNER JOIN (SELECT Clients.ClientID, UsersToClients.userid, Clients.ClientName ");
					SQLStatement.Append("FROM Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID ");
					SQLStatement.Append("WHERE (userid = @UserID)) AS UTC2 ON UTC.ClientID = UTC2.ClientID ");
					SQLStatement.Append("WHERE UTC.userid <> @UserID AND UTC.groupSecurityLevel <= ");
					SQLStatement.Append("(SELECT Groups.groupSecurityLevel FROM Groups WHERE Groups.groupId = (SELECT GroupId FROM Users WHERE Users.userid = @UserID)) ");
				}

				// With EnableDealerPrefix set to N > 0, only user names that start with the
				// caller's first N characters match: N = 3 and caller "abc-user" keep names
				// matching "abc%".
				if (m_oAppConfig.EnableDealerPrefix > 0)
				{
					SQLStatement.Append("AND UTC.UserName LIKE LEFT((SELECT Users.UserName FROM Users WHERE Users.UserID = @UserID), " + m_oAppConfig.EnableDealerPrefix.ToString() + ") + '%'");
				}

				if (SQLUserNamePattern != null && SQLUserNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND UTC.UserName LIKE @UserNamePattern ");
				}
				if (SQLFullNamePattern != null && SQLFullNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND ISNULL(UTC.UserFirstName,'') + ' ' + ISNULL(UTC.UserLastName,'') LIKE @FullNamePattern ");
				}
				if (SQLCompanyNamePattern != null && SQLCompanyNamePattern.Length > 0)
				{
					SQLStatement.Append(" AND ISNULL(UTC.CompanyName,'') LIKE @CompanyNamePattern ");
				}
				if (GroupID != Guid.Empty)
				{
					SQLStatement.Append(" AND UTC.GroupID = @GroupID ");
				}
				// ActiveOnly drops rows whose Status is 1 and keeps rows with a NULL Status.
				if (ActiveOnly)
				{
					SQLStatement.Append(" AND (Status <> 1 OR Status Is NULL) ");
				}
				SQLStatement.Append("ORDER BY UserName");
			}

			return m_retry.ExecuteWithRetry(conn =>
			{
				using (SqlCommand comm = new SqlCommand(SQLStatement.ToString(), conn))
				{
					comm.CommandType = System.Data.CommandType.Text;
					comm.Parameters.AddWithValue("@UserID", userID);
					// All pattern parameters and @GroupID are always added, even when their
					// clauses are absent, so the text can reference any of them.
					comm.Parameters.Add("@UserNamePattern", patternType).Value = SQLUserNamePattern ?? string.Empty;
					comm.Parameters.Add("@FullNamePattern", patternType).Value = SQLFullNamePattern ?? string.Empty;
					comm.Parameters.Add("@CompanyNamePattern", patternType).Value = SQLCompanyNamePattern ?? string.Empty;
					comm.Parameters.AddWithValue("@GroupID", GroupID);
					//This query may take long
					comm.CommandTimeout = 900;
					using (SqlDataReader dataReader = comm.ExecuteReader())
					{
						while (dataReader.Read())
						{
							UserDataMgt user = new UserDataMgt();
							if (!dataReader.IsDBNull(0))
							{
								user.UserID = dataReader.GetGuid(0);
							}

							if (!dataReader.IsDBNull(1))
							{
								user.UserName = dataReader.GetString(1);
							}

							if (!dataReader.IsDBNull(2))
							{
								user.FirstName = dataReader.GetString(2);
							}

							if (!dataReader.IsDBNull(3))
							{
								user.LastName = dataReader.GetString(3);
							}

							if (!dataReader.IsDBNull(4))
							{
								user.CompanyName = dataReader.GetString(4);
							}
							if (dataReader["Status"] != System.DBNull.Value)
							{
								// Status is unboxed as byte, so here the column must be tinyint;
								// GetUserInfo converts the same column through its text form
								// instead.
								user.UserStatus = (int)(byte)dataReader["Status"];
							}
							if (dataReader["Salt"] != System.DBNull.Value)
							{
								user.Salt = (byte[])dataReader["Salt"];
							}
							if (dataReader["HashedPassword"] != System.DBNull.Value)
							{
								user.HashedPassword = (byte[])dataReader["HashedPassword"];
							}
							if (dataReader["Manufacturer"] != System.DBNull.Value)
							{
								user.Manufacturer = Convert.ToBoolean(dataReader["Manufacturer"]);
							}
							if (dataReader["RemoteSQLServerID"] != System.DBNull.Value)
							{
								user.RemoteServerID = Convert.ToInt32(dataReader["RemoteSQLServerID"]);
							}
							tempList.Add(user);
						}
					}
				}

				return tempList;
			});
		}




		/// <summary>
		/// Manufacturer function: Returns companys linked to a client. If selectedList is True, returns the company
		/// the client is currently associated with, otherwise returns the possible company lists.
		/// </summary>
		/// <param name="ClientID">Client id.</param>
		/// <param name="isManufacturer">Boolean specifying whether the API user is a manufacturer.</param>
		/// <returns>Return list of two step companies.</returns>
		public TwoStepCompanyDataList GetCompanyCorrespondingToList(Guid ClientID, bool isManufacturer)
		{
			// Each row's company ID and name are read by ordinal without DBNull checks, and the
			// requested ClientID is stamped on every entry.
			return m_retry.ExecuteWithRetry(conn =>
			{
				TwoStepCompanyDataList TwoStepCompanies = new TwoStepCompanyDataList();

				using (SqlCommand comm = new SqlCommand("dbo.GetCompanyCorrespondingToList", conn))
				{
					comm.CommandType = CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@clientID", ClientID);

					using (System.Data.SqlClient.SqlDataReader sqlResults = comm.ExecuteReader())
					{
						while (sqlResults.Read())
						{
							TwoStepCompanyData TwoStepCompany = new TwoStepCompanyData();

							TwoStepCompany.CompanyID = sqlResults.GetGuid(0);
							TwoStepCompany.CompanyName = sqlResults.GetString(1);
							TwoStepCompany.ClientID = ClientID;

							TwoStepCompanies.Add(TwoStepCompany);
						}
					}
				}

				return TwoStepCompanies;
			});

		}

		/// <summary>
		/// Retrieves a M:M mapping between a client list and the possible sales rep list.
		/// </summary>
		/// <param name="clients">List of client ids to search for possible matches.</param>
		/// <param name="Manufacturer">Boolean specifying whether the API user is a manufacturer.</param>
		/// <returns>List of Sales Reps</returns>
		public SalesRepList GetSalesRepCorrespondingToList(Guid[] clients, bool Manufacturer)
		{
			// With no clients and no manufacturer flag, the procedure is skipped and an empty list
			// is returned. For a manufacturer, @clientIDList is sent as an empty string. Otherwise
			// the IDs go as a comma-terminated string such as "id1,id2,".
			return m_retry.ExecuteWithRetry(conn =>
			{
				SalesRepList SalesRepIDList = new SalesRepList();
				if (clients.Length != 0 || Manufacturer == true)
				{
					string SQLStatement = "dbo.GetSalesRepCorrespondingToList";

					string TempIDList = "";
					using (SqlCommand comm = new SqlCommand(SQLStatement, conn))
					{
						//Query the db to retrieve the possible lists that match the above list of constraints
						comm.CommandType = System.Data.CommandType.StoredProcedure;
						comm.Parameters.AddWithValue("@manufacturer", Manufacturer);

						if (Manufacturer == false)
						{
							for (int i = 0; i < clients.Length; i++)
							{
								TempIDList = TempIDList + clients[i].ToString() + ",";
							}
						}
						comm.Parameters.AddWithValue("@clientIDList", TempIDList);
						using (SqlDataReader sqlResults = comm.ExecuteReader())
						{
							while (sqlResults.Read())
							{
								SalesRep data = new SalesRep();
								if (sqlResults["SalesRepID"] != System.DBNull.Value)
								{
									data.SalesRepID = (Guid)sqlResults["SalesRepID"];
								}
								if (sqlResults["SalesRepCode"] != System.DBNull.Value)
								{
									data.SalesRepCode = System.Convert.ToString(sqlResults["SalesRepCode"]);
								}
								if (sqlResults["RepName"] != System.DBNull.Value)
								{
									data.RepName = System.Convert.ToString(sqlResults["RepName"]);
								}
								if (sqlResults["Notes"] != System.DBNull.Value)
								{
									data.Notes = System.Convert.ToString(sqlResults["Notes"]);
								}
								if (sqlResults["UserID"] != System.DBNull.Value)
								{
									data.UserID = (Guid)sqlResults["UserID"];
								}
								if (sqlResults["Active"] != System.DBNull.Value)
								{
									// Active is kept in its text form, as the column prints
									// through ToString.
									data.Active = sqlResults["Active"].ToString();
								}
								if (sqlResults["IntegrationID"] != System.DBNull.Value)
								{
									data.IntegrationID = sqlResults["IntegrationID"].ToString();
								}
								SalesRepIDList.Add(data);
							}
						}
					}
				}

				return SalesRepIDList;
			});
		}


		/// <summary>
		/// Returns clients linked to a client or user.
		/// </summary>
		/// <param name="clientID">Client id.</param>
		/// <param name="isManufacturer">Boolean specifying whether the API user is a manufacturer.</param>
		/// <returns>Return list of client objects.</returns>
		public ClientDataList GetClientsAssociatedWithList(Guid clientID, bool isManufacturer)
		{
			// Each row yields a reduced ClientData with ID, name, integration ID, attention flag,
			// credit balance and status; all other properties keep their defaults.
			return m_retry.ExecuteWithRetry(conn =>
			{
				ClientDataList clients = new ClientDataList();
				ClientData client = new ClientData();

				using (SqlCommand comm = new SqlCommand("dbo.GetClientsAssociatedWithList", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@clientID", clientID);
					comm.Parameters.AddWithValue("@isManufacturer", isManufacturer);

					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						clients = new ClientDataList();
						while (sqlResults.Read())
						{
							client = new ClientData();

							if (sqlResults["ClientID"] != System.DBNull.Value)
							{
								client.ClientID = (Guid)sqlResults["ClientID"];
							}

							if (sqlResults["ClientName"] != System.DBNull.Value)
							{
								client.ClientName = (string)sqlResults["ClientName"];
							}
							if (sqlResults["IntegrationID"] != System.DBNull.Value)
							{
								client.IntegrationID = (string)sqlResults["IntegrationID"];
							}
							if (sqlResults["NeedsAttention"] != System.DBNull.Value)
							{
								client.NeedsAttention = Convert.ToBoolean(sqlResults["NeedsAttention"]);
							}
							if (sqlResults["CreditBalance"] != System.DBNull.Value)
							{
								client.CreditBalance = Convert.ToDouble(sqlResults["CreditBalance"]);
							}
							if (sqlResults["Status"] != System.DBNull.Value)
							{
								client.Status = Convert.ToInt32(sqlResults["Status"]);
							}
							clients.Add(client);
						}
					}
				}


				return clients;
			});
		}

		/// <summary>
		/// Pattern variant: converts both patterns the way GetUsersAssociatedWith does and also
		/// tells the procedure each pattern's length and whether it is empty.
		/// </summary>
		public ClientDataList GetClientsAssociatedWithList(Guid UserID, bool isManufacturer, string ClientNamePattern, string ClientNumberPattern)
		{
			return m_retry.ExecuteWithRetry(conn =>
			{
				ClientDataList clients = new ClientDataList();
				ClientData client = new ClientData();
				System.Text.StringBuilder SQLStatement = new System.Text.StringBuilder();


				using (SqlCommand comm = new SqlCommand("dbo.GetClientsAssociatedWithListPattern", conn))
				{
					bool UseClientNamePattern = true;
					bool UseClientNumberPattern = true;
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					if (ClientNamePattern == null)
					{
						ClientNamePattern = "";
					}
					if (ClientNumberPattern == null)
					{
						ClientNumberPattern = "";
					}
					string SQLClientNamePattern = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(ClientNamePattern);
					string SQLClientNumberPattern = SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(ClientNumberPattern);
					// A pattern that converts to an empty string turns its Use flag off; an empty
					// input therefore applies no filter on that field as far as these flags go.
					if (SQLClientNamePattern.Length == 0)
					{
						UseClientNamePattern = false;
					}
					if (SQLClientNumberPattern.Length == 0)
					{
						UseClientNumberPattern = false;
					}
					comm.Parameters.AddWithValue("@UserID", UserID);
					comm.Parameters.AddWithValue("@IsManufacturer", isManufacturer);
					comm.Parameters.AddWithValue("@ClientNamePattern", SQLClientNamePattern);
					comm.Parameters.AddWithValue("@ClientNamePatternLength", SQLClientNamePattern.Length);
					comm.Parameters.AddWithValue("@ClientNumberPattern", SQLClientNumberPattern);
					comm.Parameters.AddWithValue("@ClientNumberPatternLength", SQLClientNumberPattern.Length);
					comm.Parameters.AddWithValue("@UseClientNamePattern", UseClientNamePattern);
					comm.Parameters.AddWithValue("@UseClientNumberPattern", UseClientNumberPattern);

					// 900 seconds replaces the default 30-second command timeout.
					comm.CommandTimeout = 900;
					using (System.Data.SqlClient.SqlDataReader sqlResults = comm.ExecuteReader())
					{
						clients = new ClientDataList();
						while (sqlResults.Read())
						{
							client = new ClientData();

							if (sqlResults["ClientID"] != System.DBNull.Value)
							{
								client.ClientID = (Guid)sqlResults["ClientID"];
							}

							if (sqlResults["ClientName"] != System.DBNull.Value)
							{
								client.ClientName = (string)sqlResults["ClientName"];
							}
							if (sqlResults["IntegrationID"] != System.DBNull.Value)
							{
								client.IntegrationID = (string)sqlResults["IntegrationID"];
							}
							if (sqlResults["NeedsAttention"] != System.DBNull.Value)
							{
								client.NeedsAttention = Convert.ToBoolean(sqlResults["NeedsAttention"]);
							}

							if (sqlResults["CreditBalance"] != System.DBNull.Value)
							{
								client.CreditBalance = Convert.ToDouble(sqlResults["CreditBalance"]);
							}
							if (sqlResults["Status"] != System.DBNull.Value)
							{
								client.Status = Convert.ToInt32(sqlResults["Status"]);
							}
							clients.Add(client);
						}
					}
				}


				return clients;
			});
		}
		/// <summary>
		///  Updates Users To Sales Rep Info
		/// </summary>
		/// <param name="UserID"></param>
		/// <param name="SalesRepIDs"></param>
		/// <returns></returns>
		public ReturnCodes UpdateUsersToSalesRep(Guid UserID, List<Guid> SalesRepIDs)
		{
			// Standalone form: opens its own retry transaction and runs the overload that takes
			// conn and trans.
			return m_retry.ExecuteWithRetry((conn, trans) =>
			{
				return UpdateUsersToSalesRep(UserID, SalesRepIDs, conn, trans);
			});
		}

		/// <summary>
		/// Replaces the user's sales-rep links in one call with a comma-terminated ID string, such
		/// as "r1,r2,"; an empty list sends an empty string. SalesRepIDs must not be null. Returns
		/// Success unless the procedure throws, and that value becomes UpdateUser's result.
		/// </summary>
		public ReturnCodes UpdateUsersToSalesRep(Guid UserID, List<Guid> SalesRepIDs, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand comm = new SqlCommand("dbo.UpdateUsersToSalesRep", conn, trans))
			{
				//Update the database
				comm.CommandType = System.Data.CommandType.StoredProcedure;

				string RepIDs = "";
				foreach (Guid id in SalesRepIDs)
				{
					RepIDs = RepIDs + id.ToString() + ",";
				}
				comm.Parameters.AddWithValue("@userID", UserID);
				comm.Parameters.AddWithValue("@salesRepIDs", RepIDs);
				comm.ExecuteNonQuery();
			}
			return ReturnCodes.Success;
		}

		/// <summary>
		/// Retrieve all the group data of all groups that are "below" the specified user's view
		/// </summary>
		/// <param name="userID">The user's ID</param>
		/// <returns>An array containing the group data</returns>
		public GroupDataList RetrievePossibleGroupsFor(Guid userID)
		{
			// allowSameGroupSecurityLevel is true when there is no configuration; otherwise it
			// follows CanAssignSameGroupSecurityLevel.
			return m_retry.ExecuteWithRetry(conn =>
			{
				GroupDataList data = new GroupDataList();
				using (SqlCommand comm = new SqlCommand("dbo.RetrievePossibleGroupsFor", conn))
				{
					bool allowSameGroupSecurityLevel = true;
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					if (m_oAppConfig != null)
					{
						allowSameGroupSecurityLevel = m_oAppConfig.CanAssignSameGroupSecurityLevel;
					}
					comm.Parameters.AddWithValue("@userID", userID);
					comm.Parameters.AddWithValue("@allowSameSecurityLevel", allowSameGroupSecurityLevel);

					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						GroupData group = new GroupData();
						while (sqlResults.Read())
						{
							group = new GroupData();

							if (!sqlResults.IsDBNull(0))
							{
								group.GroupID = sqlResults.GetGuid(0);
							}

							if (!sqlResults.IsDBNull(1))
							{
								group.groupName = sqlResults.GetString(1);
							}

							if (!sqlResults.IsDBNull(2))
							{
								group.SecurityXML = sqlResults.GetString(2);
							}
							data.Add(group);
						}
					}
				}
				return data;
			});
		}

		public bool CheckForUserName2(string userName)
		{
			// True only when the first row's first column is non-NULL; no row or a NULL value
			// gives false.
			return m_retry.ExecuteWithRetry(conn =>
			{
				bool result = false;

				using (SqlCommand comm = new SqlCommand("dbo.CheckForUserName2", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@userName", userName);

					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						if (sqlResults.Read())
						{
							if (!sqlResults.IsDBNull(0))
							{
								result = true;
							}
						}
					}

				}

				return result;
			});
		}

		public bool CheckForManagerSecurityLevel(Guid userID)
		{
			// Passes if the user holds either tag; CheckForSecurity stops at the first tag that
			// validates.
			ArrayList securityLevels = new ArrayList();

			securityLevels.Add("SetupUser");
			securityLevels.Add("ManageUsers");

			return CheckForSecurity(userID, securityLevels);
		}

		public bool CheckForClientManagerSecurityLevel(Guid userID)
		{
			// Same as the manager check, with ManageClients as the second tag.
			ArrayList securityLevels = new ArrayList();

			securityLevels.Add("SetupUser");
			securityLevels.Add("ManageClients");

			return CheckForSecurity(userID, securityLevels);
		}

		/// <summary>
		/// Takes the connection as an argument and uses no instance state. A null or empty password
		/// sets salt and hash to NULL and returns a null salt. Otherwise a new salt is generated on
		/// every call, the hash is computed from it, and the salt is returned through the out
		/// parameter.
		/// </summary>
		public static ReturnCodes UpdatePasswordUserStatic(SqlConnection Connection, Guid userID, string Password, int iUpdateExpirationDays, out byte[] salt)
		{
			object hSalt;
			object hHashedPass;

			if (string.IsNullOrEmpty(Password))
			{
				hSalt = DBNull.Value;
				hHashedPass = DBNull.Value;
				salt = null;
			}
			else
			{
				salt = Hash.CreateCenterPointUserPasswordSalt();
				hSalt = salt;
				hHashedPass = Hash.HashCenterPointUserPasswordToBytes(salt, Password);
			}

			using (SqlCommand comm = new SqlCommand("dbo.UpdatePasswordUser", Connection))
			{
				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@userID", userID);
				// Both binary parameters are declared with size 32 and take DBNull when no
				// password is given.
				comm.Parameters.Add("@salt", SqlDbType.Binary, 32).Value = hSalt;
				comm.Parameters.Add("@hashedPassword", SqlDbType.Binary, 32).Value = hHashedPass;
				// The expiration days are passed through unchanged; their effect is decided inside
				// dbo.UpdatePasswordUser.
				comm.Parameters.AddWithValue("@updateExpirationDays", iUpdateExpirationDays);
                comm.ExecuteNonQuery();
			}
			return ReturnCodes.Success;
		}

		public ReturnCodes UpdatePasswordUser(Guid userID, string Password, int iUpdateExpirationDays, out byte[] salt)
		{
			// A lambda cannot assign an out parameter of the enclosing method, so the salt goes
			// through a local first and is copied out after the call.
			byte[] tempSalt = null;
            
			var result = m_retry.ExecuteWithRetry(conn => UpdatePasswordUserStatic(conn, userID, Password, iUpdateExpirationDays, out tempSalt));

			salt = tempSalt;

			// The ERP sync runs after and outside the retry call and re-reads the user from the
			// database. This method also accepts a null configuration.
			if (m_oAppConfig != null && m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
			{
				using (RemoteDataAccessSQL dbProvider = this.GetRemoteDataAccessSQL())
				{
					dbProvider.SendUserUpdateFromDatabase(userID);
				}
			}

			return result;
		}

		public static ReturnCodes UpdateEULAVersionStatic(SqlConnection Connection, Guid userID, int acceptedVersion)
		{
			// Plain UPDATE keyed by user ID; an unknown user changes zero rows and still returns
			// Success.
			using (SqlCommand comm = new SqlCommand("UPDATE Users SET EULAVersion = @AcceptedVersion WHERE userid = @UserID", Connection))
			{
				comm.CommandType = System.Data.CommandType.Text;
				comm.Parameters.AddWithValue("@AcceptedVersion", acceptedVersion);
				comm.Parameters.AddWithValue("@UserID", userID);

				comm.ExecuteNonQuery();
			}

			return ReturnCodes.Success;
		}

		public ReturnCodes UpdateEULAVersion(Guid userID, int acceptedVersion)
		{
			return m_retry.ExecuteWithRetry(conn => UpdateEULAVersionStatic(conn, userID, acceptedVersion));
		}

		public static ReturnCodes GetEULAAcceptedVersionStatic(SqlConnection Connection, Guid userID, out int acceptedVersion)
		{
			// acceptedVersion stays 0 when the user does not exist or EULAVersion is NULL.
			acceptedVersion = 0;
			using (SqlCommand comm = new SqlCommand("SELECT EULAVersion FROM Users WHERE userid = @UserID", Connection))
			{
				comm.CommandType = System.Data.CommandType.Text;
				comm.Parameters.AddWithValue("@UserID", userID);

				using (SqlDataReader reader = comm.ExecuteReader())
				{
					if (reader.Read())
					{
						if (reader["EULAVersion"] != DBNull.Value)
						{
							acceptedVersion = Convert.ToInt32(reader["EULAVersion"]);
						}
					}
				}
			}
			return ReturnCodes.Success;
		}

		public ReturnCodes GetEULAAcceptedVersion(Guid userID, out int acceptedVersion)
		{
			// Same local-then-copy pattern as UpdatePasswordUser, because the lambda cannot write
			// the out parameter directly.
			int tempAcceptedVersion = 0;
			var result = m_retry.ExecuteWithRetry(conn => GetEULAAcceptedVersionStatic(conn, userID, out tempAcceptedVersion));
			acceptedVersion = tempAcceptedVersion;

			return result;
		}

		/// <summary>
		/// Build an application object from the current query row.
		/// </summary>
		/// <param name="dr">Database results of application query.</param>
		/// <returns>The application data.</returns>
		private Applications FillApplications(SqlDataReader dr)
		{

			// ApplicationID is read without a DBNull check; the other fields keep their defaults
			// when NULL.
			Applications newApp = new Applications();
			newApp.ApplicationID = (Guid)dr["ApplicationID"];
			if (dr["Name"] != System.DBNull.Value)
			{
				newApp.ApplicationName = Convert.ToString(dr["Name"]);
			}

			if (dr["InstallName"] != System.DBNull.Value)
			{
				newApp.InstallName = Convert.ToString(dr["InstallName"]);
			}

			if (dr["BasePath"] != System.DBNull.Value)
			{
				newApp.BasePath = Convert.ToString(dr["BasePath"]);
			}

			if (dr["AllUsers"] != System.DBNull.Value)
			{
				// AllUsers goes through Convert.ToInt16, so values outside the short range throw.
				newApp.AllUsers = (int)Convert.ToInt16(dr["AllUsers"]);
			}

			if (dr["NumberOfLicenses"] != System.DBNull.Value)
			{
				newApp.NumberOfLicenses = Convert.ToInt32(dr["NumberOfLicenses"]);
			}

			return newApp;

		}
		/// <summary>
		/// Update CenterPoint (if it's set), update the users to the app 
		/// info. First clear the old data, then add the new data.
		/// </summary>
		/// <param name="UserID"> The UserID which users to app info will be attached to.</param>
		/// <param name="CenterPoint"> Whether CenterPoint will be checked or not.</param>
		/// <param name="CalnoVio"> Whether CalnoVio will be checked or not.</param>
		/// <param name="PKTools"> Whether PKTools will be checked or not.</param>
		/// <param name="CreateNewPK"> Whether CreateNewPK will be checked or not.</param>
		/// <param name="EMU"> Whether EMU will be checked or not.</param>
		public void UpdateUsersToApps(Guid UserID,
			bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
		{
			// Rebuilds the user's application links. With ERP sync on, it records the current
			// links first; it then deletes all links and re-adds one per selected application
			// found by name. Example: old {A, B} and selection {B, C} give Added {B, C} and
			// Deleted {A}.
			m_retry.ExecuteWithRetry((conn, trans) =>
			{
				List<Guid> AddedAppIds = new List<Guid>();
				List<Guid> DeletedAppIds = new List<Guid>();

				if (conn != null)
				{
					ApplicationsList appList = new ApplicationsList();

					// Existing links are read only when ERP sync is on, so DeletedAppIds stays
					// empty otherwise. m_oAppConfig must be set.
					if (m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
					{
						using (SqlCommand selectExistingAppsForUserCmd = new SqlCommand("SELECT ApplicationID FROM UsersToApplications WHERE UserID = @UserID", conn, trans))
						{
							selectExistingAppsForUserCmd.CommandType = CommandType.Text;
							selectExistingAppsForUserCmd.Parameters.AddWithValue("@UserID", UserID);

							// The reader is closed explicitly before the next command runs on the
							// same connection.
							var reader = selectExistingAppsForUserCmd.ExecuteReader();
							while (reader.Read())
							{
								DeletedAppIds.Add(Guid.Parse(reader["ApplicationID"].ToString()));
							}

							reader.Close();
						}
					}

					//Remove all apps from a user
					using (SqlCommand comm = new SqlCommand("dbo.DeleteUsersToApps", conn, trans))
					{
						comm.CommandType = System.Data.CommandType.StoredProcedure;
						// The user ID is passed as a string here, while AddUserToApp passes the
						// Guid itself.
						comm.Parameters.AddWithValue("@UserID", UserID.ToString());

						comm.ExecuteNonQuery();
					}

					using (SqlCommand comm = new SqlCommand("dbo.GetAllApplications", conn, trans))
					{
						comm.CommandType = System.Data.CommandType.StoredProcedure;
						using (SqlDataReader sqlResults = comm.ExecuteReader())
						{
							while (sqlResults.Read())
							{
								Applications Data = FillApplications(sqlResults);
								appList.Add(Data);
							}
						}
					}

					// Names are compared after trimming and lower-casing, so case and surrounding
					// spaces are ignored. Each of the six flags maps to one name, except CalnoVio,
					// which maps to two; applications with any other name are never linked.
					for (int i = 0; i < appList.Count; i++)
					{
						Applications temp = appList[i];
						// ApplicationName is trimmed without a null check, so every application
						// row must have a name.
						if (temp.ApplicationName.Trim().ToLower().CompareTo("centerpoint") == 0)
						{
							//Check if we want to check CenterPoint for the user.
							if (CenterPoint == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									// Removing a re-selected app from DeletedAppIds keeps it from
									// being reported as deleted; when sync is off the list is
									// empty and Remove does nothing.
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if CenterPoint selected
						}
						else if (temp.ApplicationName.Trim().ToLower().CompareTo("calnovio") == 0 || temp.ApplicationName.Trim().ToLower().CompareTo("scheduler") == 0)
						{
							if (CalnoVio == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if calnovio selected
						}
						else if (temp.ApplicationName.Trim().ToLower().CompareTo("pktools") == 0)
						{
							if (PKTools == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if pktools selected
						}
						else if (temp.ApplicationName.Trim().ToLower().CompareTo("createnewpk") == 0)
						{
							if (CreateNewPK == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if createnewpk selected
						}
						else if (temp.ApplicationName.Trim().ToLower().CompareTo("emu") == 0)
						{
							if (EMU == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if emu selected
						}
						else if (temp.ApplicationName.Trim().ToLower().CompareTo("cachemanager") == 0)
						{
							if (CacheManager == true)
							{
								if (temp.ApplicationID.ToString().Length > 0)
								{
									AddUserToApp(UserID, temp.ApplicationID, conn, trans);
									AddedAppIds.Add(temp.ApplicationID);
									DeletedAppIds.Remove(temp.ApplicationID);
								}
							} //end if cachemanager selected
						}
					}
				}

				// The ERP notice goes out inside the delegate, after all links have been written.
				if (m_oAppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
				{
					using (var dbProvider = GetRemoteDataAccessSQL())
					{
						dbProvider.SendUserToAppUpdate(UserID, AddedAppIds, DeletedAppIds);
					}
				}
			});


		}

		/// <summary>
		/// Adds the user to the given application.
		/// </summary>
		/// <param name="UserID">User's id.</param>
		/// <param name="App">Application id.</param>
		private void AddUserToApp(Guid UserID,
			Guid App, System.Data.SqlClient.SqlConnection pplusConn, SqlTransaction transaction)
		{
			// Links one user to one application inside the caller's transaction.
			using (SqlCommand comm = new SqlCommand("dbo.AddUserToApp", pplusConn, transaction))
			{
				//Update the database

				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@UserID", UserID);
				comm.Parameters.AddWithValue("@App", App);
				comm.ExecuteNonQuery();
			}
		}

		/// <summary> 
		/// Get the lock so that no two users can edit user management information simultaneously.
		/// </summary> 
		/// <returns>True if lock has been given, false otherwise</returns>
		public bool GetLock(Guid userID)
		{
			// The lock is a field on this object, so only callers sharing this instance see it;
			// nothing is written to the database. The current owner can take it again.
			bool lockReceived = false;

			if ((m_CurrentUserID == Guid.Empty) || (m_CurrentUserID == userID))
			{
				lockReceived = true;
				m_CurrentUserID = userID;
			}

			return lockReceived;
		}

		public void ReleaseLock(Guid userID)
		{
			// Only the current owner can release it; any other ID leaves the lock as it is.
			if (m_CurrentUserID == userID)
				m_CurrentUserID = Guid.Empty;
		}

		public ReportList GetAllReportsList()
		{
			// Reads report rows by ordinal. For HTML layout reports, ordinals 9 and 10 become two
			// script references, with NULL turned into an empty string; other reports leave
			// ScriptReferences unset.
			return m_retry.ExecuteWithRetry(conn =>
			{
				ReportList data = new ReportList();
				using (SqlCommand comm = new SqlCommand("dbo.GetAllReportsList", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						WeltaRia.WebCommon.Report report = new WeltaRia.WebCommon.Report();
						while (sqlResults.Read())
						{
							report = new WeltaRia.WebCommon.Report();
							if (!sqlResults.IsDBNull(0))
							{
								report.ReportID = sqlResults.GetGuid(0);
							}

							if (!sqlResults.IsDBNull(1))
							{
								report.Name = sqlResults.GetString(1);
							}

							if (!sqlResults.IsDBNull(2))
							{
								report.Description = sqlResults.GetString(2);
							}

							if (!sqlResults.IsDBNull(3))
							{
								report.Definition = sqlResults.GetString(3);
							}
							if (!sqlResults.IsDBNull(4))
							{
								report.RecordSetPattern = sqlResults.GetString(4);
							}
							if (!sqlResults.IsDBNull(5))
							{
								report.DataSourceFileName = sqlResults.GetString(5);
							}

							if (!sqlResults.IsDBNull(6))
							{
								report.ReportOrder = sqlResults.GetInt32(6);
							}

							if (!sqlResults.IsDBNull(7))
							{
								// GetInt32 needs an int column; Convert.ToBoolean then maps any
								// nonzero value to true.
								report.ManufacturerOnly = Convert.ToBoolean(sqlResults.GetInt32(7));
							}

							if (!sqlResults.IsDBNull(8))
							{
								// GetByte needs a tinyint column.
								report.LayoutType = Convert.ToInt32(sqlResults.GetByte(8));
							}

							if (report.LayoutType == (int)ActiveReportLayoutType.HTML)
							{
								report.ScriptReferences = new List<string>(2);
								report.ScriptReferences.Add(sqlResults.IsDBNull(9) ? string.Empty : sqlResults.GetString(9));
								report.ScriptReferences.Add(sqlResults.IsDBNull(10) ? string.Empty : sqlResults.GetString(10));
							}

							data.Add(report);
						}
					}
				}
				return data;
			});
		}


		/// <summary> 
		/// Get all reports available to the client.
		/// </summary> 
		/// <param name="ClientID"> Client ID </param>
		/// <returns>List of reports available to the client</returns>
		public ReportList GetReportsForClientList(Guid ClientID)
		{
			// Same row mapping as GetAllReportsList, limited to the reports assigned to the given
			// client.
			return m_retry.ExecuteWithRetry(conn =>
			{
				ReportList data = new ReportList();
				using (SqlCommand comm = new SqlCommand("dbo.GetReportsForClientList", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@ClientID", ClientID);
					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						WeltaRia.WebCommon.Report report = new WeltaRia.WebCommon.Report();
						while (sqlResults.Read())
						{
							report = new WeltaRia.WebCommon.Report();
							if (!sqlResults.IsDBNull(0))
							{
								report.ReportID = sqlResults.GetGuid(0);
							}

							if (!sqlResults.IsDBNull(1))
							{
								report.Name = sqlResults.GetString(1);
							}

							if (!sqlResults.IsDBNull(2))
							{
								report.Description = sqlResults.GetString(2);
							}

							if (!sqlResults.IsDBNull(3))
							{
								report.Definition = sqlResults.GetString(3);
							}
							if (!sqlResults.IsDBNull(4))
							{
								report.RecordSetPattern = sqlResults.GetString(4);
							}
							if (!sqlResults.IsDBNull(5))
							{
								report.DataSourceFileName = sqlResults.GetString(5);
							}

							if (!sqlResults.IsDBNull(6))
							{
								report.ReportOrder = sqlResults.GetInt32(6);
							}
							if (!sqlResults.IsDBNull(7))
							{
								report.ManufacturerOnly = Convert.ToBoolean(sqlResults.GetInt32(7));
							}

							if (!sqlResults.IsDBNull(8))
							{
								report.LayoutType = Convert.ToInt32(sqlResults.GetByte(8));
							}

							if (report.LayoutType == (int)ActiveReportLayoutType.HTML)
							{
								report.ScriptReferences = new List<string>(2);
								report.ScriptReferences.Add(sqlResults.IsDBNull(9) ? string.Empty : sqlResults.GetString(9));
								report.ScriptReferences.Add(sqlResults.IsDBNull(10) ? string.Empty : sqlResults.GetString(10));
							}

							data.Add(report);
						}
					}
				}
				return data;
			});
		}

		/// <summary> 
		/// Set the reports available to a client.
		/// </summary> 
		/// <param name="ClientID"> Client to used </param>
		/// <param name="reports"> Reports to change for client </param>
		public void SetReportsForClient(Guid ClientID, ReportList reports)
		{
			// Joins report IDs with commas and no trailing comma: the loop adds every ID but the
			// last followed by a comma, then appends the last alone. Three reports give "a,b,c";
			// an empty list sends an empty string.
			m_retry.ExecuteWithRetry((conn, trans) =>
			{
				string reportIds = "";

				using (SqlCommand comm = new SqlCommand("dbo.SetReportsForClient", conn, trans))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@ClientID", ClientID);
					for (int i = 0; i < reports.Count - 1; i++)
					{
						WeltaRia.WebCommon.Report report = reports[i];
						reportIds = reportIds + report.ReportID.ToString() + ",";
					}
					if (reports.Count > 0)
					{
						WeltaRia.WebCommon.Report report = reports[reports.Count - 1];
						reportIds = reportIds + report.ReportID.ToString();
					}
					comm.Parameters.AddWithValue("@ReportIDs", reportIds);
					comm.ExecuteNonQuery();
				}
			});
		}


		/// <summary>
		/// Returns all available Window Store Options
		/// </summary>
		/// <param name="userID"></param>
		/// <returns></returns>
		public WindowStoreDataList GetWindowStoreOptions(Guid userID)
		{
			// Returns an empty list when UseWindowStoreFunctionality is off; m_oAppConfig must be
			// set.
			return m_retry.ExecuteWithRetry(conn =>
			{
				WindowStoreDataList data = new WindowStoreDataList();

				if (m_oAppConfig.UseWindowStoreFunctionality == true)
				{
					// Load all options this user should have access to (clients in his client list)
					string SQLStatement = "(SELECT ID, Name, City, WindowStoreNumber FROM WindowStores INNER JOIN clientsgroups cg ON windowstores.clientid = cg.clientid INNER JOIN clientsgroups cg2 ON cg.clientgroup = cg2.clientgroup INNER JOIN userstoclients utc ON cg2.clientid=utc.clientid WHERE (Active = 1 OR Active IS NULL) AND utc.userid=@UserID " +
						"UNION SELECT ID, Name, City, WindowStoreNumber FROM WindowStores INNER JOIN UsersToClients ON UsersToClients.UserID=@UserID WHERE (Active = 1 OR Active IS NULL) AND WindowStores.ClientID=UsersToClients.ClientID) " +
						"ORDER BY City ASC";
					// The query unions stores of clients in the same client group as any of the
					// user's clients with stores of the user's own clients. Only stores with
					// Active 1 or NULL are kept, UNION removes duplicates, and rows are ordered by
					// city.
					using (SqlCommand comm = new SqlCommand(SQLStatement, conn))
					{
						comm.CommandType = System.Data.CommandType.Text;
						comm.Parameters.AddWithValue("@UserID", userID);


						using (SqlDataReader sqlResults = comm.ExecuteReader())
						{
							WindowStoreData newWindowStore = null;
							while (sqlResults.Read())
							{
								newWindowStore = new WindowStoreData();
								if (sqlResults["ID"] != System.DBNull.Value)
								{
									newWindowStore.WindowStoreID = Convert.ToInt32(sqlResults["ID"]);
								}
								if (sqlResults["Name"] != System.DBNull.Value)
								{
									newWindowStore.WindowStoreName = sqlResults["Name"].ToString();
								}
								if (sqlResults["WindowStoreNumber"] != System.DBNull.Value)
								{
									newWindowStore.WindowStoreNumber = sqlResults["WindowStoreNumber"].ToString();
								}
								if (sqlResults["City"] != System.DBNull.Value)
								{
									newWindowStore.City = sqlResults["City"].ToString();
								}
								data.Add(newWindowStore);
							}
						}
					}
				}

				return data;
			});
		}

		/// <summary>
		/// Returns all available Business Segments
		/// </summary>
		/// <param name="userID"></param>
		/// <returns></returns>
		public BusinessSegmentDataList GetBusinessSegmentOptions(Guid userID)
		{
			// The user ID is sent as a string; segment ID and name are read by ordinal.
			return m_retry.ExecuteWithRetry(conn =>
			{
				BusinessSegmentDataList data = new BusinessSegmentDataList();

				using (SqlCommand comm = new SqlCommand("dbo.GetBusinessSegmentOptions", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@UserID", userID.ToString());


					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						BusinessSegmentData newBusinessSegment = null;
						while (sqlResults.Read())
						{
							newBusinessSegment = new BusinessSegmentData();
							if (!sqlResults.IsDBNull(0))
							{
								newBusinessSegment.BusinessSegmentID = sqlResults.GetInt32(0);
							}
							if (!sqlResults.IsDBNull(1))
							{
								newBusinessSegment.BusinessSegmentName = sqlResults.GetString(1);
							}
							data.Add(newBusinessSegment);
						}
					}
				}

				return data;
			});
		}

		/// <summary>
		/// Returns a list of all users this user can support
		/// </summary>
		/// <param name="userID"></param>
		/// <returns></returns>
		public UserDataMgtList GetSupportedUsersForUser(Guid userID, bool manufacturer)
		{
			// Loads the users this user may support. When the procedure returns exactly one row
			// with an empty user ID, that row is replaced by every active user associated with the
			// caller, using "*" for all three patterns.
			return m_retry.ExecuteWithRetry(conn =>
			{
				UserDataMgtList data = new UserDataMgtList();

				using (SqlCommand comm = new SqlCommand("dbo.SupportedUsersForUserGet", conn))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@UserID", userID.ToString());


					using (SqlDataReader sqlResults = comm.ExecuteReader())
					{
						UserDataMgt user = null;
						while (sqlResults.Read())
						{
							user = new UserDataMgt();
							if (!sqlResults.IsDBNull(0))
							{
								user.UserID = sqlResults.GetGuid(0);
							}

							if (!sqlResults.IsDBNull(1))
							{
								user.UserName = sqlResults.GetString(1);
							}
							if (!sqlResults.IsDBNull(2))
							{
								user.FullName = sqlResults.GetString(2);
							}
							if (sqlResults["Salt"] != System.DBNull.Value)
							{
								user.Salt = (byte[])sqlResults["Salt"];
							}
							if (sqlResults["HashedPassword"] != System.DBNull.Value)
							{
								user.HashedPassword = (byte[])sqlResults["HashedPassword"];
							}							
							data.Add(user);
						}
					}
				}
				// That fallback call runs its own retry delegate from inside this one.
				if (data.Count == 1 && data[0].UserID == Guid.Empty)
				{
					data = GetUsersAssociatedWith(userID, manufacturer, "*", "*", "*", Guid.Empty, true);
				}
				return data;
			});
		}

		/// <summary>
		/// Replaces the list of supported users: it deletes all entries for userID, then inserts
		/// each one by reusing a single command and changing only the parameter value.
		/// supportedUsers must not be null, and duplicates in it are sent as they are.
		/// </summary>
		public void SaveSupportedUsersForUser(List<Guid> supportedUsers, Guid userID, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand comm = new SqlCommand("dbo.SupportedUsersForUserDelete", conn, trans))
			{
				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@UserID", userID);
				comm.ExecuteNonQuery();
			}

			using (SqlCommand comm = new SqlCommand("dbo.SupportedUsersForUserSave", conn, trans))
			{
				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@UserID", userID);
				SqlParameter prmSupportedUserID = new SqlParameter("@SupportedUserID", SqlDbType.UniqueIdentifier);
				comm.Parameters.Add(prmSupportedUserID);
				foreach (Guid supportedUser in supportedUsers)
				{
					prmSupportedUserID.Value = supportedUser;
					comm.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Standalone form that opens its own retry transaction around the overload taking conn and
		/// trans.
		/// </summary>
		public void SaveSupportedUsersForUser(List<Guid> supportedUsers, Guid userID)
		{
			m_retry.ExecuteWithRetry((conn, trans) =>
			{
				SaveSupportedUsersForUser(supportedUsers, userID, conn, trans);
			});
			
		}

		public QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, bool IncludeAssignedHeader)
		{
			// This and the other forwarding methods below use a short-lived RemoteDataAccessSQL
			// with empty user and machine IDs, disposed when the call returns.
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.GetQuotePrintHeaders(UserID, IncludeAssignedHeader);
			}
		}

		public void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				dataAccess.SaveQuotePrintHeaders(QuotePrintHeaders);
			}
		}

		public bool IsQuotePrintHeaderExist(string HeaderName)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.IsQuotePrintHeaderExist(HeaderName);
			}
		}

		#region Pricing Profile
		public int AddPricingProfile(CommonLibrary.Preferences.PricingProfile pricingProfile)
		{
			// Pricing profile calls follow the same pattern, each on its own RemoteDataAccessSQL
			// instance.
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.AddPricingProfile(pricingProfile);
			}
		}

		public bool UpdatePricingProfile(CommonLibrary.Preferences.PricingProfile pricingProfile)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.UpdatePricingProfile(pricingProfile);
			}
		}

		public bool DeletePricingProfile(int ProfileID)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.DeletePricingProfile(ProfileID);
			}
		}

		public CommonLibrary.Preferences.PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.GetUserPricingProfiles(userID, activeOnly);
			}
		}

		public CommonLibrary.Preferences.PricingProfile GetPricingProfile(int ProfileID)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				return dataAccess.GetPricingProfile(ProfileID);
			}
		}
		#endregion


		/// <summary>
		/// Appends the user's sales-rep IDs to userobj.SalesRepIDs on the given connection, without
		/// a transaction. The list is not cleared first, so a second call on the same object adds
		/// the IDs again; SalesRepIDs must already exist.
		/// </summary>
		private void GetUsersToSalesRepInfo(UserDataMgt userobj, SqlConnection conn)
		{
			using (SqlCommand comm = new SqlCommand("dbo.GetUsersToSalesRepInfo", conn))
			{
				//Get the more complicated information
				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@UserID", userobj.UserID.ToString());
				using (SqlDataReader complicatedResults = comm.ExecuteReader())
				{
					while (complicatedResults.Read())
					{
						// SalesRepID is unboxed without a DBNull check, so the procedure must not
						// return NULL here.
						userobj.SalesRepIDs.Add((Guid)complicatedResults["SalesRepID"]);
					}
				}
			}
		}

		/// <summary>
		/// If we update any changes to clients we need to touch all users that are attached to this client.
		/// </summary>
		/// <param name="ClientID">Client's id.</param>
		/// <returns>Return status code.</returns>
		private ReturnCodes UpdateUserTimeStamps(Guid ClientID, SqlConnection conn, SqlTransaction trans)
		{
			// ClientID is passed as a string; returns Success unless the procedure throws.
			using (SqlCommand comm = new SqlCommand("dbo.UpdateUserTimeStamps", conn, trans))
			{
				//Update the database
				comm.CommandType = System.Data.CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@ClientID", ClientID.ToString());
				comm.ExecuteNonQuery();
			}
			return ReturnCodes.Success;
		}

		/// <summary>
		/// A non-empty serialization is parsed into QuotingPreferences and saved. A null or empty
		/// one deletes the client's preferences and both kinds of discount codes. conn and trans
		/// are passed on, so these writes join the caller's transaction.
		/// </summary>
		private void UpdateClientPreferences(Guid ClientID, String SerializedQuotingPreferences, SqlConnection conn, SqlTransaction trans)
		{
			using (var dataAccess = GetRemoteDataAccessSQL())
			{
				if (!string.IsNullOrEmpty(SerializedQuotingPreferences))
				{
					CommonLibrary.Preferences.QuotingPreferences QuotingPreferences = new CommonLibrary.Preferences.QuotingPreferences();
					QuotingPreferences.LoadSerialization(SerializedQuotingPreferences);
					dataAccess.SaveClientPreferences(ClientID, QuotingPreferences, conn, trans);
				}
				else
				{
					dataAccess.DeleteClientPreferences(ClientID, conn, trans);
					dataAccess.DeleteClientDiscountCodes(ClientID, DiscountCodesContext.Pricing, conn, trans);
					dataAccess.DeleteClientDiscountCodes(ClientID, DiscountCodesContext.FinalBuild, conn, trans);
				}
			}
		}

		/// <summary>
		/// Applies the change flags on a client's company list inside the caller's transaction.
		/// Companies flagged deleted are removed by ID, altered ones that are not deleted go
		/// through dbo.SaveCompanies, and discounts are then saved for every company in the list.
		/// companies must not be null.
		/// </summary>
		private void SaveCompanies(Guid ClientID, TwoStepCompanyDataList companies, SqlConnection conn, SqlTransaction trans)
		{
			if (companies.Any(x => x.WasDeleted))
			{
				using (SqlCommand comm = new SqlCommand("DELETE FROM TwoStepCompany WHERE CompanyID = @CompanyId", conn, trans))
				{
					foreach (TwoStepCompanyData cmp in companies.Where(x => x.WasDeleted))
					{
						// Parameters are cleared and re-added on each pass so the one DELETE
						// command can be reused for every deleted company.
						comm.Parameters.Clear();
						comm.Parameters.AddWithValue("CompanyId", cmp.CompanyID);
						comm.ExecuteNonQuery();
					}
				}
			}

			if (companies.Any(x => x.WasAltered && !x.WasDeleted))
			{
				// String parameters follow the database's I18N setting, except CompanyEmail, which
				// is always VarChar.
				var vcType = DetermineI18NStatus.GetVarCharType(m_sDBConnection);

				using (SqlCommand comm = new SqlCommand("dbo.SaveCompanies", conn, trans))
				{
					comm.CommandType = System.Data.CommandType.StoredProcedure;

					// Parameters are declared once with fixed types and sizes; each company only
					// changes their Value before the command runs again.
					comm.Parameters.AddRange(new SqlParameter[]
					   {
							new SqlParameter("@CompanyID", SqlDbType.UniqueIdentifier, 8),
							new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier, 8),
							new SqlParameter("@CompanyName", vcType , 100),
							new SqlParameter("@CompanyAddress1", vcType , 100),
							new SqlParameter("@CompanyAddress2", vcType , 100),
							new SqlParameter("@CompanyAddress3", vcType , 100),
							new SqlParameter("@CompanyCity",vcType ,  50),
							new SqlParameter("@CompanyState", vcType , 50),
							new SqlParameter("@CompanyFax", vcType , 50),
							new SqlParameter("@CompanyPhone", vcType , 50),
							new SqlParameter("@CompanyZip", vcType , 50),
							new SqlParameter("@CompanyCountry", vcType , 50),
							new SqlParameter("@CompanyEmail", SqlDbType.VarChar , 100),
							new SqlParameter("@IntegrationID", vcType , 50),
                            new SqlParameter("@OrderAckType", SqlDbType.Int, 4),
							new SqlParameter("@PresetMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@PresetMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MinMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@MinMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MaxMarkupAmount", SqlDbType.Money, 8),
							new SqlParameter("@MaxMarkupPercentage", SqlDbType.Decimal, 18),
							new SqlParameter("@MarkupType", SqlDbType.TinyInt, 1),
							new SqlParameter("@MarkupPriceType", SqlDbType.TinyInt, 1),
							new SqlParameter("@IntegrationID2", vcType , 50),
							new SqlParameter("@TwoStepMarkupAmt", SqlDbType.Money, 8),
							new SqlParameter("@TwoStepMarkupPct", SqlDbType.Decimal, 9)
					   });


					foreach (TwoStepCompanyData cmp in companies.Where(x => x.WasAltered && !x.WasDeleted))
					{
						comm.Parameters["@CompanyID"].Value = cmp.CompanyID;
						comm.Parameters["@ClientID"].Value = cmp.ClientID;
						// CompanyName has no NULL case and is sent as given; the optional text
						// fields below send NULL for null or empty strings.
						comm.Parameters["@CompanyName"].Value = cmp.CompanyName;
						if (!string.IsNullOrEmpty(cmp.CompanyAddress1))
						{
							comm.Parameters["@CompanyAddress1"].Value = cmp.CompanyAddress1;
						}
						else
						{
							comm.Parameters["@CompanyAddress1"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyAddress2))
						{
							comm.Parameters["@CompanyAddress2"].Value = cmp.CompanyAddress2;
						}
						else
						{
							comm.Parameters["@CompanyAddress2"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyAddress3))
						{
							comm.Parameters["@CompanyAddress3"].Value = cmp.CompanyAddress3;
						}
						else
						{
							comm.Parameters["@CompanyAddress3"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyCity))
						{
							comm.Parameters["@CompanyCity"].Value = cmp.CompanyCity;
						}
						else
						{
							comm.Parameters["@CompanyCity"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyState))
						{
							comm.Parameters["@CompanyState"].Value = cmp.CompanyState;
						}
						else
						{
							comm.Parameters["@CompanyState"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyFax))
						{
							comm.Parameters["@CompanyFax"].Value = cmp.CompanyFax;
						}
						else
						{
							comm.Parameters["@CompanyFax"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyPhone))
						{
							comm.Parameters["@CompanyPhone"].Value = cmp.CompanyPhone;
						}
						else
						{
							comm.Parameters["@CompanyPhone"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyZip))
						{
							comm.Parameters["@CompanyZip"].Value = cmp.CompanyZip;
						}
						else
						{
							comm.Parameters["@CompanyZip"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyCountry))
						{
							comm.Parameters["@CompanyCountry"].Value = cmp.CompanyCountry;
						}
						else
						{
							comm.Parameters["@CompanyCountry"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyEmail))
						{
							comm.Parameters["@CompanyEmail"].Value = cmp.CompanyEmail;
						}
						else
						{
							comm.Parameters["@CompanyEmail"].Value = DBNull.Value;
						}
						if (!string.IsNullOrEmpty(cmp.CompanyIntegrationID))
						{
							comm.Parameters["@IntegrationID"].Value = cmp.CompanyIntegrationID;
						}
						else
						{
							comm.Parameters["@IntegrationID"].Value = DBNull.Value;
						}

						// A negative OrderAckType is sent as NULL; 0 and above are sent as given.
						if (cmp.OrderAckType >= 0)
						{
							comm.Parameters["@OrderAckType"].Value = cmp.OrderAckType;
						}
						else {
							comm.Parameters["@OrderAckType"].Value = DBNull.Value;
						}

						// Preset, minimum and maximum markups are always sent, with no NULL case.
						comm.Parameters["@PresetMarkupAmount"].Value = cmp.PresetMarkupAmount;
						comm.Parameters["@PresetMarkupPercentage"].Value = cmp.PresetMarkupPercentage;
						comm.Parameters["@MinMarkupAmount"].Value = cmp.MinMarkupAmount;
						comm.Parameters["@MinMarkupPercentage"].Value = cmp.MinMarkupPercentage;
						comm.Parameters["@MaxMarkupAmount"].Value = cmp.MaxMarkupAmount;
						comm.Parameters["@MaxMarkupPercentage"].Value = cmp.MaxMarkupPercentage;
						comm.Parameters["@MarkupType"].Value = cmp.MarkupType;
						comm.Parameters["@MarkupPriceType"].Value = cmp.MarkupPriceType;
						if (!string.IsNullOrEmpty(cmp.CompanyIntegrationID2))
						{
							comm.Parameters["@IntegrationID2"].Value = cmp.CompanyIntegrationID2;
						}
						else
						{
							comm.Parameters["@IntegrationID2"].Value = DBNull.Value;
						}

						// Both two-step markups are nullable; null and 0 are both sent as NULL.
						if (cmp.TwoStepMarkupAmt != null && cmp.TwoStepMarkupAmt != 0)
						{
							comm.Parameters["@TwoStepMarkupAmt"].Value = cmp.TwoStepMarkupAmt;
						}
						else
						{
							comm.Parameters["@TwoStepMarkupAmt"].Value = DBNull.Value;
						}

						if (cmp.TwoStepMarkupPct != null && cmp.TwoStepMarkupPct != 0)
						{
							comm.Parameters["@TwoStepMarkupPct"].Value = cmp.TwoStepMarkupPct;
						}
						else
						{
							comm.Parameters["@TwoStepMarkupPct"].Value = DBNull.Value;
						}

						comm.ExecuteNonQuery();
					}
				}
			}

			// Discounts are processed for every company in the list, after the company rows have
			// been written.
			foreach (TwoStepCompanyData cmp in companies)
			{
				SaveTwoStepCompanyDiscounts(cmp.CompanyID, cmp.Discounts, conn, trans);
			}
		}
		/// <summary>
		/// Reads the user's security XML once through a RemoteDataAccessSQL bound to userID.
		/// Returns true as soon as any tag validates; an empty tag list gives false.
		/// </summary>
		private bool CheckForSecurity(Guid userID, ArrayList securitySettings)
		{
			bool result = false;

			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL(userID))
			{
				string userSecurityXML = remoteDataAccess.GetUserSecurity();

				foreach (string securityTag in securitySettings)
				{
					if (UserSecurityParser.ValidateSecurity(userSecurityXML, securityTag))
					{
						result = true;
						break;
					}
				}
			}

			return result;
		}

		private void DeleteClientCompanies(Guid ClientID, System.Data.SqlClient.SqlConnection conn, SqlTransaction trans)
		{

			// Removes all companies of a client through a stored procedure inside the caller's
			// transaction.
			using (SqlCommand comm = new SqlCommand("dbo.DeleteClientCompanies", conn, trans))
			{
				comm.CommandType = CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@ClientID", ClientID.ToString());
				comm.ExecuteNonQuery();
			}
		}

		public TwoStepCompanyData GetCompany(Guid companyID)
		{
			// Returns null when no company matches; otherwise fills the company from the first row
			// and loads its discounts with a nested retry call.
			return m_retry.ExecuteWithRetry(conn =>
			{

				TwoStepCompanyData CompanyData = null;

				using (SqlCommand comm = new SqlCommand("dbo.GetTwoStepCompany", conn))
				{
					comm.CommandType = CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@CompanyID", companyID);
					using (SqlDataReader dataReader = comm.ExecuteReader())
					{
						if (dataReader.Read())
						{
							CompanyData = new TwoStepCompanyData();

							FillTwoStepCompanyFromDataReader(dataReader, CompanyData);
							CompanyData.Discounts = GetTwoStepCompanyDiscounts(CompanyData.CompanyID);
						}
					}
				}

				return CompanyData;
			});
		}


		private TwoStepCompanyDiscountList GetTwoStepCompanyDiscounts(Guid twoStepCompanyID)
		{

			// DiscountID is parsed from its text form, so a uniqueidentifier or a GUID string
			// column both work. The percentage must be a decimal column and the name must not be
			// NULL.
			return m_retry.ExecuteWithRetry(conn =>
			{

				TwoStepCompanyDiscountList discounts = new TwoStepCompanyDiscountList();

				using (SqlCommand comm = new SqlCommand("dbo.GetTwoStepCompanyDiscounts", conn))
				{
					comm.CommandType = CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyID);
					using (SqlDataReader dataReader = comm.ExecuteReader())
					{
						while (dataReader.Read())
						{
							TwoStepCompanyDiscount discount = new TwoStepCompanyDiscount();
							discount.DiscountID = new Guid(Convert.ToString(dataReader["DiscountID"]));
							discount.DiscountPercentage = (decimal)dataReader["DiscountPercentage"];
							discount.DiscountName = (string)dataReader["DiscountName"];

							discounts.Add(discount);
						}
					}
				}

				return discounts;
			});
		}


		/// <summary>
		/// Deletes the discounts flagged as deleted for this company, then calls
		/// dbo.AddTwoStepCompanyDiscount for each altered one that is not deleted. A new command is
		/// built per altered discount, while the deletes reuse one. discounts must not be null.
		/// </summary>
		private void SaveTwoStepCompanyDiscounts(Guid twoStepCompanyID, TwoStepCompanyDiscountList discounts, SqlConnection conn, SqlTransaction trans)
		{
			if (discounts.Any(x => x.WasDeleted))
			{
				using (SqlCommand comm = new SqlCommand("DELETE FROM dbo.TwoStepCompanyDiscounts WHERE TwoStepCompanyID = @TwoStepCompanyID AND DiscountID = @DiscountID", conn, trans))
				{
					foreach (TwoStepCompanyDiscount discount in discounts.Where(x => x.WasDeleted))
					{
						comm.Parameters.Clear();
						comm.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyID);
						comm.Parameters.AddWithValue("@DiscountID", discount.DiscountID);
						comm.ExecuteNonQuery();
					}
				}
			}

			if (discounts.Any(x => x.WasAltered && !x.WasDeleted))
			{
				foreach (TwoStepCompanyDiscount discount in discounts.Where(x => x.WasAltered && !x.WasDeleted))
				{
					using (SqlCommand comm = new SqlCommand("dbo.AddTwoStepCompanyDiscount", conn, trans))
					{
						comm.CommandType = CommandType.StoredProcedure;
						comm.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyID);
						comm.Parameters.AddWithValue("@DiscountID", discount.DiscountID);
						comm.Parameters.AddWithValue("@DiscountPercentage", discount.DiscountPercentage);
						comm.ExecuteNonQuery();
					}
				}
			}
		}

		public DiscountInfoList GetDiscountsForClientLimitedInfo(Guid clientID)
		{
			// After the reader closes, the list is sorted with DiscountInfoComparer, so the order
			// comes from that comparer and not from the procedure.
			return m_retry.ExecuteWithRetry(conn =>
			{

				DiscountInfoList discounts = new DiscountInfoList();
				using (SqlCommand comm = new SqlCommand("dbo.GetDiscountsForClient", conn))
				{
					comm.CommandType = CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@ClientID", clientID);
					using (SqlDataReader dataReader = comm.ExecuteReader())
					{
						while (dataReader.Read())
						{
							DiscountInfo discount = new DiscountInfo();
							discount.ID = new Guid(Convert.ToString(dataReader["DiscountID"]));
							discount.Name = (string)dataReader["DiscountName"];

							discounts.Add(discount);
						}
					}
				}
				discounts.Sort(new DiscountInfoComparer());

				return discounts;
			});
		}


		private TwoStepCompanyDataList GetCompaniesForClient(Guid ClientID)
		{
			// For each company row, discounts are fetched with a nested retry call while this
			// reader is still open.
			return m_retry.ExecuteWithRetry(conn =>
			{

				TwoStepCompanyDataList Companies = new TwoStepCompanyDataList();

				using (SqlCommand comm = new SqlCommand("dbo.GetCompany", conn))
				{
					comm.CommandType = CommandType.StoredProcedure;
					comm.Parameters.AddWithValue("@ClientID", ClientID.ToString());
					using (SqlDataReader dataReader = comm.ExecuteReader())
					{
						while (dataReader.Read())
						{
							TwoStepCompanyData CompanyData = new TwoStepCompanyData();
							FillTwoStepCompanyFromDataReader(dataReader, CompanyData);
							CompanyData.Discounts = GetTwoStepCompanyDiscounts(CompanyData.CompanyID);
							Companies.Add(CompanyData);
						}
					}
				}

				return Companies;
			});
		}

		private void FillTwoStepCompanyFromDataReader(SqlDataReader reader, TwoStepCompanyData company)
		{

			// ClientID, CompanyID and CompanyName are required and read without DBNull checks; the
			// other fields keep their defaults when NULL.
			company.ClientID = (Guid)reader["ClientID"];
			company.CompanyID = (Guid)reader["CompanyID"];
			company.CompanyName = (string)reader["CompanyName"];
			if (reader["CompanyAddress1"] != System.DBNull.Value)
			{
				company.CompanyAddress1 = (string)reader["CompanyAddress1"];
			}
			if (reader["CompanyAddress2"] != System.DBNull.Value)
			{
				company.CompanyAddress2 = (string)reader["CompanyAddress2"];
			}
			if (reader["CompanyAddress3"] != System.DBNull.Value)
			{
				company.CompanyAddress3 = (string)reader["CompanyAddress3"];
			}
			if (reader["CompanyCity"] != System.DBNull.Value)
			{
				company.CompanyCity = (string)reader["CompanyCity"];
			}
			if (reader["CompanyState"] != System.DBNull.Value)
			{
				company.CompanyState = (string)reader["CompanyState"];
			}
			if (reader["CompanyFax"] != System.DBNull.Value)
			{
				company.CompanyFax = (string)reader["CompanyFax"];
			}
			if (reader["CompanyPhone"] != System.DBNull.Value)
			{
				company.CompanyPhone = (string)reader["CompanyPhone"];
			}
			if (reader["CompanyZip"] != System.DBNull.Value)
			{
				company.CompanyZip = (string)reader["CompanyZip"];
			}
			if (reader["CompanyEmail"] != System.DBNull.Value)
			{
				company.CompanyEmail = (string)reader["CompanyEmail"];
			}
			if (reader["IntegrationID"] != System.DBNull.Value)
			{
				company.CompanyIntegrationID = (string)reader["IntegrationID"];
			}
			if (reader["OrderAckType"] != System.DBNull.Value)
			{
				// OrderAckType goes through its text form and Int32.Parse, so any integer column
				// type works.
				company.OrderAckType = Int32.Parse(reader["OrderAckType"].ToString());
			}
			if (reader["IntegrationID2"] != System.DBNull.Value)
			{
				company.CompanyIntegrationID2 = (string)reader["IntegrationID2"];
			}
			if (reader["CompanyCountry"] != System.DBNull.Value)
			{
				company.CompanyCountry = (string)reader["CompanyCountry"];
			}
			if (reader["MarkupType"] != System.DBNull.Value)
			{
				// Integer columns are cast to the markup enums without a range check, so a number
				// outside the enum's members is kept as it is.
				company.MarkupType = (TwoStepCompanyMarkupTypes)Convert.ToInt32(reader["MarkupType"]);
			}
			if (reader["MarkupPriceType"] != System.DBNull.Value)
			{
				company.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)Convert.ToInt32(reader["MarkupPriceType"]);
			}
			if (reader["PresetMarkupAmount"] != System.DBNull.Value)
			{
				// Money and decimal columns unbox straight to decimal; the two-step fields use
				// Convert.ToDecimal and therefore also accept float columns.
				company.PresetMarkupAmount = (decimal)reader["PresetMarkupAmount"];
			}
			if (reader["PresetMarkupPercentage"] != System.DBNull.Value)
			{
				company.PresetMarkupPercentage = (decimal)reader["PresetMarkupPercentage"];
			}
			if (reader["MinMarkupAmount"] != System.DBNull.Value)
			{
				company.MinMarkupAmount = (decimal)reader["MinMarkupAmount"];
			}
			if (reader["MinMarkupPercentage"] != System.DBNull.Value)
			{
				company.MinMarkupPercentage = (decimal)reader["MinMarkupPercentage"];
			}
			if (reader["MaxMarkupAmount"] != System.DBNull.Value)
			{
				company.MaxMarkupAmount = (decimal)reader["MaxMarkupAmount"];
			}
			if (reader["MaxMarkupPercentage"] != System.DBNull.Value)
			{
				company.MaxMarkupPercentage = (decimal)reader["MaxMarkupPercentage"];
			}
			if (reader["TwoStepMarkupAmt"] != System.DBNull.Value)
			{
				company.TwoStepMarkupAmt = Convert.ToDecimal(reader["TwoStepMarkupAmt"]);
			}
			if (reader["TwoStepMarkupPct"] != System.DBNull.Value)
			{
				company.TwoStepMarkupPct = Convert.ToDecimal(reader["TwoStepMarkupPct"]);
			}
		}

		/// <summary>
		/// Plain substring test on the XML text: only this exact spelling, with value "1" and a
		/// space before the slash, counts, so equivalent XML written differently returns false. A
		/// null string throws.
		/// </summary>
		private bool IsEngineer(string sSecurityXML)
		{
			return sSecurityXML.Contains("<Engineer value=\"1\" />");
		}

		/// <summary>
		/// Adds a parameter with an explicit SQL type, then sets its value through the collection
		/// indexer.
		/// </summary>
		private void CreateParams(SqlCommand Command, string PropertyName
			, System.Data.SqlDbType Type, object Value)
		{
			Command.Parameters.Add(PropertyName, Type);
			Command.Parameters[PropertyName].Value = Value;
		}

		/// <summary>
		/// clientId is optional, and null is passed through unchanged.
		/// </summary>
		public UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.GetTwoStepCompaniesForUser(userId, clientId);
			}
		}

		public bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.SaveUserTwoStepCompany(userId, twoStepCompanyId, setDefault);
			}
		}

		/// <summary>
		/// The middle argument is always false for this call.
		/// </summary>
		public Guid GetDefaultTwoStepCompanyID(Guid userId, Guid clientId)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.GetDefaultTwoStepCompanyID(userId, false, clientId);
			}
		}

		public bool UserEmailAddressIsUnique(Guid userId, string userEmail)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.UserEmailAddressIsUnique(userId, userEmail);
			}
		}

		public bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.UserIntegrationIdIsUnique(userId, userIntegrationId);
			}
		}

		public bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
		{
			using (RemoteDataAccessSQL remoteDataAccess = GetRemoteDataAccessSQL())
			{
				return remoteDataAccess.RemoveTwoStepCompanyForUser(userId, twoStepCompanyId);
			}
		}

		/// <summary>
		/// Every RemoteDataAccessSQL in this class comes from one of these overloads, and callers
		/// dispose it with a using block.
		/// </summary>
		private RemoteDataAccessSQL GetRemoteDataAccessSQL()
		{
			return GetRemoteDataAccessSQL(Guid.Empty, Guid.Empty);
		}

		private RemoteDataAccessSQL GetRemoteDataAccessSQL(Guid UserID)
		{
			return GetRemoteDataAccessSQL(UserID, Guid.Empty);
		}

		/// <summary>
		/// UserID and MachineID are set before Initialize, with Guid.Empty when the caller has
		/// none. Initialize gets this class's connection string and configuration, with null as its
		/// third argument.
		/// </summary>
		private RemoteDataAccessSQL GetRemoteDataAccessSQL(Guid UserID, Guid MachineID)
		{
			RemoteDataAccessSQL remoteDataAccessSQL = new RemoteDataAccessSQL();
			remoteDataAccessSQL.UserID = UserID;
			remoteDataAccessSQL.MachineID = MachineID;
			remoteDataAccessSQL.Initialize(m_sDBConnection, m_oAppConfig, null);

			return remoteDataAccessSQL;
		}
		#endregion



	}
}
