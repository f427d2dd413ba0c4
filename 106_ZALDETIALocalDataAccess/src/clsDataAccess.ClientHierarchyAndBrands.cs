/*
 * Reads and writes client hierarchy links, a user's sales reps, user and client brand links,
 * client quoting preferences and brand version data. Most reads open a connection with
 * GetDBConnection, build SQL text with GUID literals from SQLHelper.GetGuidSyntax for the current
 * m_eCenterpointDBType, and return an empty list when no connection is available; most also hold
 * m_oLockObject while they run. User brand lists, brand names and per-version brand lists are
 * looked up in m_oDataAccessCache first and stored there after a query. The private save helpers
 * run on a connection the caller supplies and replace data: they delete the existing rows for the
 * user or client, then insert new rows through a data adapter filled from an empty "WHERE 1=0"
 * select. GetBrandPKVersions builds its map from GetBrandLimitedInfo.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		#region Pricing DDLDA

		#region Hierarchy Sets

		/// <summary>
		/// Returns the ChildClientID of every ClientsToClients row whose ClientID is the given
		/// parent, skipping null values. The query has no DISTINCT, so a child linked twice appears
		/// twice. The list is empty when there is no connection or no matching row.
		/// </summary>
		public List<System.Guid> GetChildClientIDs(System.Guid ParentClientID)
		{
			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbConnection oDBConnection;
				List<System.Guid> children = new List<System.Guid>();
				System.Guid guidTmp;

				oDBConnection = GetDBConnection();
				if (oDBConnection != null)
				{
					System.Data.Common.DbCommand oCommand;

					oSelectSql = new System.Text.StringBuilder();
					// GetGuidSyntax formats the GUID as a literal for the current provider type,
					// so the same query text works across database types.
					oSelectSql.Append("SELECT ChildClientID FROM ClientsToClients WHERE ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ParentClientID));
					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), oDBConnection);
					oCommand.CommandType = CommandType.Text;
					System.Data.Common.DbDataReader dbReader = oCommand.ExecuteReader();

					while (dbReader.Read())
					{
						if (!dbReader.IsDBNull(0))
						{
							guidTmp = dbReader.GetGuid(0);
							children.Add(guidTmp);
						}
					}

					// The reader is closed before the connection, since the connection cannot be
					// closed cleanly while a reader is still open on it.
					dbReader.Close();

					CloseDBConnection(oDBConnection);
				}

				return children;
			}
		}

		/// <summary>
		/// Keeps only those clients of the current user that act as a parent somewhere in
		/// ClientsToClients. It gathers every distinct parent ClientID, loads the user's full
		/// client list with GetAllClientsForUser, and removes each entry whose ID is not among
		/// those parents. The result keeps the order GetAllClientsForUser gave. When there is no
		/// connection, an empty list is returned.
		/// </summary>
		public CommonLibrary.NameValue.NameGUIDList GetParentClients(bool IsManufacturer)
		{
			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbConnection oDBConnection;
				System.Data.Common.DbDataReader dbReader;
				CommonLibrary.NameValue.NameGUIDList GUIDList = new CommonLibrary.NameValue.NameGUIDList();
				List<System.Guid> parentIDs = new List<System.Guid>();

				oDBConnection = GetDBConnection();
				if (oDBConnection != null)
				{
					System.Data.Common.DbCommand oCommand;

					oSelectSql = new StringBuilder();
					oSelectSql.Append("SELECT DISTINCT ClientID FROM ClientsToClients");
					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), oDBConnection);
					oCommand.CommandType = CommandType.Text;
					dbReader = oCommand.ExecuteReader();

					while (dbReader.Read())
					{
						if (!dbReader.IsDBNull(0))
						{
							parentIDs.Add(dbReader.GetGuid(0));
						}
					}

					dbReader.Close();

					CloseDBConnection(oDBConnection);

					// This runs after the connection above is closed, and its result replaces the
					// empty list created at the start. UserID here is this instance's member,
					// since the method takes no user argument.
					GUIDList = GetAllClientsForUser(UserID, IsManufacturer);

					//Chop off dealers that don't have child clients
					for (int i = 0; i < GUIDList.Count; i++)
					{
						CommonLibrary.NameValue.NameGUID tmp = GUIDList[i];
						if (!parentIDs.Contains(tmp.ID))
						{
							// Stepping i back after RemoveAt keeps the loop on the element that
							// shifted into slot i. For [A, B, C] with B not a parent: at i = 1, B
							// is removed, i drops to 0, the loop raises it to 1 again, and C is
							// checked next.
							GUIDList.RemoveAt(i);
							i--;
						}
					}
				}
				return GUIDList;
			}

		}

		/// <summary>
		/// Mirror of GetParentClients: keeps only those of the user's clients that appear as a
		/// ChildClientID in ClientsToClients, using the same in-place removal loop.
		/// </summary>
		public CommonLibrary.NameValue.NameGUIDList GetChildClients(bool IsManufacturer)
		{
			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbConnection oDBConnection;
				System.Data.Common.DbDataReader dbReader;
				CommonLibrary.NameValue.NameGUIDList GUIDList = new CommonLibrary.NameValue.NameGUIDList();
				List<System.Guid> childIDs = new List<System.Guid>();

				oDBConnection = GetDBConnection();
				if (oDBConnection != null)
				{
					System.Data.Common.DbCommand oCommand;

					oSelectSql = new StringBuilder();
					oSelectSql.Append("SELECT DISTINCT ChildClientID FROM ClientsToClients");
					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), oDBConnection);

					oCommand.CommandType = CommandType.Text;
					dbReader = oCommand.ExecuteReader();

					while (dbReader.Read())
					{
						if (!dbReader.IsDBNull(0))
						{
							childIDs.Add(dbReader.GetGuid(0));
						}
					}

					dbReader.Close();

					CloseDBConnection(oDBConnection);

					GUIDList = GetAllClientsForUser(UserID, IsManufacturer );

					//Chop off dealers or stores that aren't children of another client
					for (int i = 0; i < GUIDList.Count; i++)
					{
						CommonLibrary.NameValue.NameGUID tmp = GUIDList[i];
						if (!childIDs.Contains(tmp.ID))
						{
							GUIDList.RemoveAt(i);
							i--;
						}
					}
				}
				return GUIDList;
			}

		}

		#endregion

		#region sales reps
		/// <summary>
		/// Gets the sales rep codes that are linked to this user
		/// </summary>
		/// <returns></returns>
		public List<string> GetUsersToSalesRepCodes()
		{
			lock (m_oLockObject)
			{
				string sSQL;
				DbCommand dbCommand;
				List<string> lSalesRepCodes = new List<string>();
				DbConnection dbConnection = GetDBConnection();

				if (dbConnection != null)
				{
					// The user comes from the gUserID member, not from an argument. Because of the
					// inner join, a link whose SalesRepID has no SalesRep row yields no code.
					sSQL = "SELECT SalesRepCode FROM UsersToSalesRep INNER JOIN SalesRep ON UsersToSalesRep.SalesRepID = SalesRep.SalesRepID WHERE UsersToSalesRep.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
					dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, dbConnection);
					dbCommand.CommandType = CommandType.Text;
					DbDataReader dbReader = dbCommand.ExecuteReader();

					while (dbReader.Read())
					{
						if (!dbReader.IsDBNull(0))
						{
							lSalesRepCodes.Add(dbReader.GetString(0));
						}
					}

					dbReader.Close();
					CloseDBConnection(dbConnection);
				}

				return lSalesRepCodes;
			}
		}

		/// <summary>
		/// Gets the sales rep Ids associated to a user
		/// </summary>
		/// <returns></returns>
		public List<Guid> GetUsersToSalesRepIDs()
		{
			// Derives the IDs from GetUsersToSalesRepIDsAndNames, so they come back in the same
			// order, sorted by rep name.
			lock (m_oLockObject)
			{
				List<Guid> repGuidList = new List<Guid>();
				NameGUIDList repList = GetUsersToSalesRepIDsAndNames();
				foreach (NameGUID rep in repList)
				{
					repGuidList.Add(rep.ID);
				}
				return repGuidList;
			}
		}

		/// <summary>
		/// Gets the sales rep ids and names that are linked to this user
		/// </summary>
		/// <returns></returns>
		public NameGUIDList GetUsersToSalesRepIDsAndNames()
        {
            NameGUIDList lSalesReps = new NameGUIDList();
            // Unlike its siblings, this method takes no lock, and it releases the connection,
            // command and reader through using blocks rather than through CloseDBConnection.
            using (DbConnection dbConnection = GetDBConnection())
            {
                using (DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    var sql = "SELECT UsersToSalesRep.SalesRepID, SalesRep.RepName FROM UsersToSalesRep ";
                    sql += "INNER JOIN SalesRep ON SalesRep.SalesRepID = UsersToSalesRep.SalesRepID ";
                    sql += "WHERE UsersToSalesRep.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                    // Sorting by RepName fixes the order of the result and of the ID list built
                    // from it.
                    sql += " ORDER BY SalesRep.RepName ";
                    
                    dbCommand.CommandText = sql;
                    dbCommand.Connection = dbConnection;
                    dbCommand.CommandType = CommandType.Text;

                    using (DbDataReader dbReader = dbCommand.ExecuteReader())
                    {
                       
                        while (dbReader.Read())
                        {
                            var sr = new NameGUID();
                            sr.ID = dbReader.GetGuid(0);
                            sr.Name = dbReader.GetString(1);
                            lSalesReps.Add(sr);
                        }
                    }
                }
            }

            return lSalesReps;
        }

		#endregion

		#region Users and Clients

		/// <summary>
		/// Because &amp;&amp; binds tighter than ||, the flag is true when HasAccessToAllBrands is
		/// set or when BrandFilterType is neither ExcludedOnly nor SelectedOnly. For example,
		/// HasAccessToAllBrands false with SelectedOnly gives false, and the user's brand list is
		/// loaded. The flag comes from this instance's members, not from the UserID argument.
		/// UserBrands stays null whenever the flag is true.
		/// </summary>
		public void GetUserBrandAccess(Guid UserID, out bool UserHasAccessToAllBrands, out List<int> UserBrands)
		{
			UserBrands = null;

			UserHasAccessToAllBrands = HasAccessToAllBrands ||
					BrandFilterType != BrandFilterType.ExcludedOnly &&
					!(BrandFilterType == BrandFilterType.SelectedOnly);

			if (!UserHasAccessToAllBrands)
			{
				UserBrands = this.GetUsersToBrands(UserID);
			}
		}

		/// <summary>
		/// Returns all brands linked to the user, active or not, on its own connection. The using
		/// block disposes that connection after the overload returns.
		/// </summary>
		public List<int> GetUsersToBrands(Guid UserID)
		{
			using (DbConnection Connection = GetDBConnection())
			{
				return this.GetUsersToBrands(UserID, false, Connection);
			}
		}

		public List<int> GetUsersToBrands(Guid UserID, bool ActiveBrandsOnly, DbConnection Connection)
		{

			// The cache is checked before the lock is taken, with separate maps for active-only
			// and full lists. A hit returns the cached list object itself, so a caller that
			// changes the returned list also changes the cached entry.
			if (ActiveBrandsOnly && m_oDataAccessCache.UserActiveBrands.ContainsKey(UserID))
				return m_oDataAccessCache.UserActiveBrands[UserID];

			if (!ActiveBrandsOnly && m_oDataAccessCache.UserBrands.ContainsKey(UserID))
				return m_oDataAccessCache.UserBrands[UserID];

			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbDataReader dbReader;
				List<int> brandIDs = new List<int>();

				if (Connection != null)
				{
					System.Data.Common.DbCommand oCommand;

					if (ActiveBrandsOnly)
					{
						// Active here means BrandStatus is null or 1. The join to Brands also
						// drops links to brand IDs that have no Brands row.
						oSelectSql = new StringBuilder("SELECT Brands.BrandID FROM UsersToBrands INNER JOIN Brands on Brands.BrandID = UsersToBrands.BrandID");
						oSelectSql.AppendFormat(" WHERE UserID = {0} AND (Brands.BrandStatus is null or Brands.BrandStatus = 1)", SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID));
					}
					else
					{
						oSelectSql = new StringBuilder("SELECT BrandID FROM UsersToBrands WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID));
					}

					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), Connection);
					oCommand.CommandType = CommandType.Text;
					dbReader = oCommand.ExecuteReader();

					while (dbReader.Read())
					{
						if (!dbReader.IsDBNull(0))
						{
							brandIDs.Add(dbReader.GetInt32(0));
						}
					}

					dbReader.Close();

					// Nothing is cached when Connection was null. A result that was queried is
					// cached even when it is empty, and that empty list is then returned for this
					// user until the entry is removed.
					if (ActiveBrandsOnly)
						m_oDataAccessCache.UserActiveBrands[UserID] = brandIDs;
					else
						m_oDataAccessCache.UserBrands[UserID] = brandIDs;
				}

				return brandIDs;
			}
		}

		/// <summary>
		/// Replaces all brand links of a user: existing rows are deleted, then one row per entry in
		/// lBrands is inserted. An empty lBrands leaves the user with no links.
		/// </summary>
		private void AddUsersToBrands(Guid gUserID, List<int> lBrands, DbConnection Connection)
		{
			//Clean up first
			this.DeleteUsersToBrands(gUserID, Connection);

			// The "WHERE 1=0" select returns no rows. Filling with MissingSchemaAction.AddWithKey
			// still gives the table schema and keys, so NewRow has UserID and BrandID columns, and
			// Update sends only the added rows.
			string sSQL = "SELECT * FROM UsersToBrands WHERE 1=0";
			using (DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection))
			{
				dbCommand.CommandType = CommandType.Text;
				using (DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCommand))
				{
					DataSet dsBox = new DataSet();
					DBFactory.BuildCommand(m_eCenterpointDBType, dbAdapter);
					dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
					dbAdapter.Fill(dsBox,"UsersToBrands");

					for (int i = 0; i < lBrands.Count; i++)
					{
						DataRow drNew = dsBox.Tables[0].NewRow();
						drNew["UserID"] = gUserID;
						drNew["BrandID"] = lBrands[i];
						dsBox.Tables[0].Rows.Add(drNew);
					}

					dbAdapter.Update(dsBox, "UsersToBrands");
				}
			}

			//Clear cached results
			m_oDataAccessCache.UserBrands.Remove(gUserID);
			// Both cached lists are built from UsersToBrands, so both are dropped. The next
			// GetUsersToBrands call for this user then queries again.
			m_oDataAccessCache.UserActiveBrands.Remove(gUserID);
		}

		/// <summary>
		/// Same delete-then-insert replacement as AddUsersToBrands, for ClientsToBrands. No cache
		/// entry is cleared here, because GetClientsToBrands always queries the database.
		/// </summary>
		private void AddClientsToBrands(Guid ClientID, List<int> lBrands, DbConnection Connection)
		{
			//Clean up first
			this.DeleteClientsToBrands(ClientID, Connection);

			string sSQL = "SELECT * FROM ClientsToBrands WHERE 1=0";
			DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
			dbCommand.CommandType = CommandType.Text;
			DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCommand);
			try
			{
				DataSet dsBox = new DataSet();
				DBFactory.BuildCommand(m_eCenterpointDBType, dbAdapter);
				dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
				dbAdapter.Fill(dsBox, "ClientsToBrands");

				for (int i = 0; i < lBrands.Count; i++)
				{
					DataRow drNew = dsBox.Tables[0].NewRow();
					drNew["ClientID"] = ClientID; ;
					drNew["BrandID"] = lBrands[i];
					dsBox.Tables[0].Rows.Add(drNew);
				}

				dbAdapter.Update(dsBox, "ClientsToBrands");
			}
			finally
			{
				if (dbAdapter != null)
					dbAdapter.Dispose();
			}
		}

		/// <summary>
		/// Removes every UsersToBrands row of the user on the supplied connection. It does not
		/// touch the brand caches; AddUsersToBrands clears them after its insert.
		/// </summary>
		private void DeleteUsersToBrands(Guid gUserID, DbConnection pplusConn)
		{
			string sSQL;

			sSQL = "DELETE FROM UsersToBrands WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);

			using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn))
			{
				command.ExecuteNonQuery();
			}
		}

		private void DeleteClientsToBrands(Guid gClientID, DbConnection pplusConn)
		{
			string sSQL;

			sSQL = "DELETE FROM ClientsToBrands WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);

			DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);

			command.ExecuteNonQuery();
		}

		/// <summary>
		/// Rewrites a client's preferences. The old ClientPreferences row is always deleted. A new
		/// row is inserted only when HasData(false) is true. Discount codes and customer list price
		/// codes are saved afterwards either way, so they are replaced even when no preference row
		/// is written.
		/// </summary>
		private void SaveClientPreferences(Guid ClientID, QuotingPreferences oPreferences, DbConnection pplusConn)
		{
			this.DeleteClientPreferences(ClientID, pplusConn);
			if (oPreferences.HasData(false))
			{
				// A fresh QuotingPreferences serves as the baseline. Each field is written only
				// when it differs from this default, and the other columns are left unset in the
				// new row.
				QuotingPreferences oDefault = new QuotingPreferences();
				string sSQL;
				sSQL = "SELECT * FROM ClientPreferences WHERE 1=0";
				DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
				dbCommand.CommandType = CommandType.Text;
				DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCommand);
				try
				{
					DataSet dsBox = new DataSet();
					DBFactory.BuildCommand(m_eCenterpointDBType, dbAdapter);
					dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
					dbAdapter.Fill(dsBox, "ClientPreferences");

					DataRow drNew;
					drNew = dsBox.Tables[0].NewRow();
					drNew["ClientID"] = ClientID;
					if (oPreferences.ConfiguratorPreferences != null && oPreferences.ConfiguratorPreferences.Count > 0)
					{
						// The configurator preferences are serialized, zipped and stored in
						// PreferencesXmlComp. The app config decides whether the list is first
						// passed through TranslatePreferenceList. When the list is null or empty,
						// the column is not set.
						if (m_oAppConfig.CheckForTranslatedPrefsGlobalChanges)
						{
							drNew["PreferencesXmlComp"] = CommonLibrary.Zip.ZipData(QuotingPreferences.TranslatePreferenceList(oPreferences.ConfiguratorPreferences,false).GetSerialization());
						}
						else
						{
							drNew["PreferencesXmlComp"] = CommonLibrary.Zip.ZipData(oPreferences.ConfiguratorPreferences.GetSerialization());
						}
					}

					// For example, if MarginPct equals the default value, it is not assigned. Such
					// a field then holds whatever the new row gives it, not an explicit value.
					if (oPreferences.Disclaimer != oDefault.Disclaimer)
						drNew["Disclaimer"] = oPreferences.Disclaimer;
					if (oPreferences.MarginAmt != oDefault.MarginAmt)
						drNew["MarginAmt"] = oPreferences.MarginAmt;
					if (oPreferences.MarginPct != oDefault.MarginPct)
						drNew["MarginPct"] = oPreferences.MarginPct;
					if (oPreferences.Tax1 != oDefault.Tax1)
						drNew["Tax1"] = oPreferences.Tax1;
					if (oPreferences.Tax2 != oDefault.Tax2)
						drNew["Tax2"] = oPreferences.Tax2;
					if (oPreferences.FreightAmt != oDefault.FreightAmt)
						drNew["FreightAmt"] = oPreferences.FreightAmt;
					if (oPreferences.FreightPct != oDefault.FreightPct)
						drNew["FreightPct"] = oPreferences.FreightPct;
					if (oPreferences.LaborAmt != oDefault.LaborAmt)
						drNew["LaborAmt"] = oPreferences.LaborAmt;
					if (oPreferences.LaborPct != oDefault.LaborPct)
						drNew["LaborPct"] = oPreferences.LaborPct;
					if (oPreferences.LaborTaxable != oDefault.LaborTaxable)
						drNew["LaborTaxable"] = oPreferences.LaborTaxable;
					if (oPreferences.FreightTaxable != oDefault.FreightTaxable)
						drNew["FreightTaxable"] = oPreferences.FreightTaxable;

					if (oPreferences.PricingProfileID != oDefault.PricingProfileID)
						drNew["PricingProfileID"] = oPreferences.PricingProfileID;

					dsBox.Tables[0].Rows.Add(drNew);

					dbAdapter.Update(dsBox, "ClientPreferences");
				}
				finally
				{
					if (dbAdapter != null)
						dbAdapter.Dispose();
				}
			}

			//Save discount codes
			this.SaveClientDiscountCodes(ClientID, oPreferences.DiscountCodes, DiscountCodesContext.UnitDiscounts, pplusConn);
			this.SaveClientDiscountCodes(ClientID, oPreferences.CustomerListPriceCodes, DiscountCodesContext.CustomerListPrice, pplusConn);
		}

		/// <summary>
		/// Replaces one kind of a client's discount codes. The delete always runs first, so a null
		/// or empty list clears that kind of code for the client. Each code becomes one row holding
		/// the client ID, the code's ID and its percentage.
		/// </summary>
		private void SaveClientDiscountCodes(Guid ClientID, DiscountCodeList lCodes, DiscountCodesContext eDiscountType, DbConnection pplusConn)
		{
			//Clean up
			this.DeleteClientDiscountCodes(ClientID, eDiscountType, pplusConn);

			if (lCodes == null || lCodes.Count == 0)
				return;

			string sSQL;

			// The same mapping is used in DeleteClientDiscountCodes: CustomerListPrice goes to
			// ClientsToCustomerListPriceCodes, and every other context goes to
			// ClientsToDiscountCodes.
			string sTable =  (eDiscountType == DiscountCodesContext.CustomerListPrice) ? "ClientsToCustomerListPriceCodes" : "ClientsToDiscountCodes";
			sSQL = "SELECT * FROM " + sTable + " WHERE 1=0";

			DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
			dbCommand.CommandType = CommandType.Text;
			DbDataAdapter dbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCommand);
			try
			{
				DataSet dsBox = new DataSet();
				DBFactory.BuildCommand(m_eCenterpointDBType, dbAdapter);
				dbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
				dbAdapter.Fill(dsBox, sTable);

				foreach (ZALDETIA.CommonLibrary.NameValue.DiscountCode oCode in lCodes)
				{
					DataRow drNew = dsBox.Tables[0].NewRow();
					drNew["ClientID"] = ClientID;
					drNew["DiscountCodeID"] = oCode.ID;
					drNew["Percentage"] = oCode.Percent;
					dsBox.Tables[0].Rows.Add(drNew);
				}

				dbAdapter.Update(dsBox, sTable);
			}
			finally
			{
				if (dbAdapter != null)
					dbAdapter.Dispose();
			}
		}

		private void DeleteClientPreferences(Guid ClientID, DbConnection pplusConn)
		{
			string sSQL;

			// Deletes the client's preference row so that SaveClientPreferences can insert a fresh
			// one, or leave none when there is no data.
			sSQL = "DELETE FROM ClientPreferences WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);

			cmd.ExecuteNonQuery();
		}

		private void DeleteClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType, DbConnection pplusConn)
		{
			string sSQL;

			string sTable = (eDiscountType == DiscountCodesContext.CustomerListPrice) ? "ClientsToCustomerListPriceCodes" : "ClientsToDiscountCodes";
			sSQL = "DELETE FROM " + sTable + " WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);


			DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
			cmd.ExecuteNonQuery();
		}

		/// <summary>
		/// Returns every brand linked to the client, active or not, by passing no user and
		/// ActiveBrandsOnly false.
		/// </summary>
		public List<int> GetClientsToBrands(Guid clientID)
		{
			return this.GetClientsToBrands(clientID, null, false);
		}

		/// <summary>
		/// Has two modes. With a ClientID, it reads that client's links. Without one, it reads the
		/// links of every client joined to userID through UsersToClients. At least one ID must be
		/// given, because casting a null userID to Guid throws InvalidOperationException.
		/// </summary>
		private List<int> GetClientsToBrands(Guid? ClientID, Guid? userID, bool ActiveBrandsOnly)
		{
			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbDataReader dbReader;
				List<int> brandIDs = new List<int>();

				DbConnection oDBConnection = GetDBConnection();
				if (oDBConnection != null)
				{
					System.Data.Common.DbCommand oCommand;
					if (ClientID != null)
					{
						if (ActiveBrandsOnly)
						{
							oSelectSql = new System.Text.StringBuilder("SELECT ClientsToBrands.BrandID FROM ClientsToBrands  INNER JOIN Brands on Brands.BrandID = ClientsToBrands.BrandID WHERE ClientID = {0} AND (Brands.BrandStatus is null or Brands.BrandStatus = 1)");
							// The {0} placeholder is filled by StringBuilder.Replace with the
							// provider-specific GUID literal.
							oSelectSql.Replace("{0}", SQLHelper.GetGuidSyntax(m_eCenterpointDBType, (Guid)ClientID));
						}
						else
						{
							oSelectSql = new System.Text.StringBuilder("SELECT BrandID FROM ClientsToBrands WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, (Guid)ClientID));
						}
					}
					else
					{
						if (ActiveBrandsOnly)
						{
							// The OleDb query puts the first join in parentheses, which that
							// provider's SQL needs when more than one join is used. The other
							// query gives the same result in plain join syntax.
							if (m_eCenterpointDBType != DataProviderType.OleDb)
							{
								oSelectSql = new StringBuilder("SELECT CTB.BrandID FROM ClientsToBrands CTB INNER JOIN UsersToClients UTC ON UTC.ClientID = CTB.ClientID INNER JOIN Brands on Brands.BrandID = CTB.BrandID WHERE UTC.UserID = {0} AND (Brands.BrandStatus is null or Brands.BrandStatus = 1)");
							}
							else
							{
								oSelectSql = new StringBuilder("SELECT CTB.BrandID FROM (ClientsToBrands CTB INNER JOIN Brands B ON CTB.BrandID = B.BrandID) INNER JOIN UsersToClients  UTC ON CTB.ClientID = UTC.ClientID WHERE UTC.UserID = {0} AND (B.BrandStatus IS NULL OR B.BrandStatus = 1)");
							}
						}
						else
						{
							oSelectSql = new StringBuilder("SELECT CTB.BrandID FROM ClientsToBrands CTB INNER JOIN UsersToClients UTC ON UTC.ClientID = CTB.ClientID WHERE UTC.UserID = {0}");
						}

						oSelectSql.Replace("{0}", SQLHelper.GetGuidSyntax(m_eCenterpointDBType, (Guid)userID));
					}

					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), oDBConnection);
					oCommand.CommandType = CommandType.Text;
					dbReader = oCommand.ExecuteReader();

					while (dbReader.Read())
					{
						// When no client is given, one brand can arrive once for each of the
						// user's clients, so duplicates are skipped. For example, clients X and Y
						// both linked to brand 5 give 5 once.
						if (!dbReader.IsDBNull(0) && !brandIDs.Contains(dbReader.GetInt32(0)))
							brandIDs.Add(dbReader.GetInt32(0));
					}

					dbReader.Close();

					CloseDBConnection(oDBConnection);
				}

				return brandIDs;
			}
		}

		#endregion

		#region Brands

		/// <summary>
		/// Reads every brand, or only those whose status is null or 1, with no caching. A null
		/// BrandStatus, vendor backend name or image location leaves that property at the value a
		/// new CPBrand has.
		/// </summary>
		public CommonLibrary.Brands.CPBrandList GetAllBrands(bool ActiveBrandsOnly)
		{
			lock (m_oLockObject)
			{
				StringBuilder sSelect = new StringBuilder();
				DbConnection Connection = GetDBConnection();
				DbDataReader dbReader = null;
				CPBrandList brands = new CPBrandList();
				CPBrand brand = null;

				if (Connection != null)
				{
					sSelect.AppendLine("SELECT b.BrandID, b.DisplayName, b.BrandStatus, b.PKVendorBackendName,b.ProductTreeImageLocation");
					sSelect.AppendLine("From Brands b");
					if (ActiveBrandsOnly)
						sSelect.AppendLine("WHERE b.BrandStatus IS NULL OR b.BrandStatus = 1");

					dbReader = DBFactory.GetCommand(m_eCenterpointDBType, sSelect.ToString(), Connection).ExecuteReader();

					while (dbReader.Read())
					{
						brand = new CPBrand();
						brand.BrandID = Int32.Parse(dbReader["BrandID"].ToString());
						brand.DisplayName = dbReader["DisplayName"].ToString();
						if (dbReader["BrandStatus"] != System.DBNull.Value)
							brand.Status = (BrandStatus)Int32.Parse(dbReader["BrandStatus"].ToString());
						if (dbReader["PKVendorBackendName"] != System.DBNull.Value)
							brand.PKVendorBackendName = dbReader["PKVendorBackendName"].ToString();
						if (dbReader["ProductTreeImageLocation"] != System.DBNull.Value)
							brand.ProductTreeImageLocation = dbReader["ProductTreeImageLocation"].ToString();

						brands.Add(brand);
					}
					DisposeReader(dbReader);

					CloseDBConnection(Connection);
				}

				return brands;
			}
		}

		/// <summary>
		/// The cache is keyed by BrandID alone, so a name found for one configurator type and
		/// version is returned for any later pair with the same BrandID. A missing or null name is
		/// not cached and gives an empty string, so the query runs again next time.
		/// </summary>
		public string GetBrandName(int ConfiguratorType, int PKVersion, int BrandID)
		{
			if (m_oDataAccessCache.BrandNames.ContainsKey(BrandID))
			{
				return m_oDataAccessCache.BrandNames[BrandID];
			}

			lock (m_oLockObject)
			{
				System.Text.StringBuilder oSelectSql;
				System.Data.Common.DbDataReader dbReader;
				string sBrandName = string.Empty;

				DbConnection Connection = GetDBConnection();
				if (Connection != null)
				{
					System.Data.Common.DbCommand oCommand;
					oSelectSql = new System.Text.StringBuilder("select BrandName from brandversions where ConfiguratorType = " + ConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString() + " and BrandID = " + BrandID.ToString());
					oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSelectSql.ToString(), Connection);
					oCommand.CommandType = CommandType.Text;
					dbReader = oCommand.ExecuteReader();
					if (dbReader.Read() && !dbReader.IsDBNull(0))
					{
						sBrandName = dbReader.GetString(0);
						m_oDataAccessCache.BrandNames[BrandID] = sBrandName;
					}

					dbReader.Close();

					CloseDBConnection(Connection);
				}

				return sBrandName;
			}
		}

		#region BrandTree and BrandDetail
		/// <summary>
		/// Reads the brand ID, name and brand version for one configurator type and version,
		/// through a cache keyed by both. The lock is taken only in VendorMode. It is taken with
		/// Monitor so that the outer finally releases it on every exit, including the early cached
		/// return.
		/// </summary>
		private CommonLibrary.Brands.CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion, DbConnection Connection)
		{
			CommonLibrary.Brands.CPBrandList _BrandInfo = new ZALDETIA.CommonLibrary.Brands.CPBrandList();

			if (VendorMode)
			{
				System.Threading.Monitor.Enter(m_oLockObject);
			}
			try
			{
				// Check the memory cache first.
				if (m_oDataAccessCache != null)
				{
					CommonLibrary.Brands.CPBrandList cached = m_oDataAccessCache.GetCachedBrands(ConfiguratorType, PKVersion);

					if (cached != null)
					{
						// The return happens inside the try, so the outer finally still runs and
						// releases the monitor.
						return cached;
					}
				}

				System.Data.Common.DbDataReader oDbReader = null;
				string sSql;

				try
				{
					if (Connection != null)
					{
						sSql = "SELECT BrandID, BrandName, BrandPKVersion FROM BrandVersions WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString();

						System.Data.Common.DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSql, Connection);
						oCommand.CommandType = CommandType.Text;
						oDbReader = oCommand.ExecuteReader();

						while (oDbReader.Read())
						{
							CPBrand _Brand = new CPBrand();
							
							// A null name becomes an empty string. A null BrandID or
							// BrandPKVersion leaves that property unassigned on the new CPBrand.
							if (oDbReader["BrandName"] == System.DBNull.Value)
							{
								_Brand.DisplayName = string.Empty;
							}
							else
							{
								_Brand.DisplayName = oDbReader["BrandName"].ToString();
							}

							if (oDbReader["BrandID"] != System.DBNull.Value)
							{
								_Brand.BrandID = Convert.ToInt32(oDbReader["BrandID"]);
							}

							if (oDbReader["BrandPKVersion"] != DBNull.Value)
							{
								_Brand.BrandPKVersion = Convert.ToInt32(oDbReader["BrandPKVersion"]);
							}

							_BrandInfo.Add(_Brand);
						}
					}
				}
				finally
				{
					if (oDbReader != null)
					{
						oDbReader.Dispose();
					}
				}

				// Update the memory cache.
				if (m_oDataAccessCache != null && Connection != null)
				{
					// The list is cached even when it is empty, but not when Connection was null.
					// Later calls for the same configurator type and version then get a cached
					// empty list without querying.
					m_oDataAccessCache.AddToCachedBrands(ConfiguratorType, PKVersion, _BrandInfo);
				}
			}

			finally
			{
				if (VendorMode)
				{
					System.Threading.Monitor.Exit(m_oLockObject);
				}
			}

			return _BrandInfo;
		}

		public CommonLibrary.Brands.CPBrandList GetBrandLimitedInfo(int ConfiguratorType, int PKVersion)
		{
			// This connection is disposed here after the overload returns.
			using (DbConnection oDbConnection = GetDBConnection())
			{
				// The overload does not close the connection, so it is released here by disposal.
				return GetBrandLimitedInfo(ConfiguratorType, PKVersion, oDbConnection);
			}
		}
		#endregion
		#endregion

		#region Configurator Versions

		/// <summary>
		/// Maps each BrandID to its BrandPKVersion for the configurator type and version.
		/// Dictionary.Add throws on a repeated key, so each BrandID must occur once in the brand
		/// list.
		/// </summary>
		public Dictionary<int, int> GetBrandPKVersions(int ConfiguratorType, int PKVersion)
		{
			Dictionary<int, int> Brands = new Dictionary<int,int>();

			foreach (CPBrand brand in this.GetBrandLimitedInfo(ConfiguratorType, PKVersion))
			{
				Brands.Add(brand.BrandID, brand.BrandPKVersion);
			}

			//If no cross-references were found, then place an entry for BrandID 0 and the matching PKVersion
			if (Brands.Count == 0)
				Brands.Add(0, PKVersion);

			return Brands;
		}

		#endregion
		#endregion
	}
}
