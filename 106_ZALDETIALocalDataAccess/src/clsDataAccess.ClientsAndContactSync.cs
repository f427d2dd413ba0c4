/*
 * Keeps client and contact records in the local database and, when asked, in a shared database
 * file named by path. Add and edit calls write a contact in two adapter passes over the contacts
 * table, then save the related extra data, disclaimer, preferences and client links on one local
 * connection. Contacts written without a confirmed shared copy get a null Synced flag;
 * SyncStaleContacts later pushes each such contact through SyncContact and sets the flag on
 * success. GetSharedContacts goes the other way, copying shared contacts changed since the last
 * stored timestamp into the local table. Public writers take m_oLockObject, which nested calls on
 * the same thread re-enter without blocking.
 */
namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		/// <summary>
		/// Deletes every listed group with one IN statement on the caller's connection, which must
		/// already be open; the connection is neither opened nor closed here.
		/// </summary>
		private void DeleteGroups(System.Data.Common.DbConnection pplusConn, ZALDETIA.CommonLibrary.GroupList groupsToDelete)
		{
			// A null or empty list sends no statement to the database.
			if (null != groupsToDelete && groupsToDelete.Count > 0)
			{
				string generalSQL = "DELETE FROM Groups WHERE GroupID IN ({0})";
				string joinedIDs = string.Empty;
				
				foreach(ZALDETIA.CommonLibrary.Group group in groupsToDelete)
				{
					// A comma goes before every ID but the first, so two groups give an IN list of
					// two GetGuidSyntax literals joined by one comma.
					if (joinedIDs.Length > 0) 
					{
						joinedIDs += ",";
					}
					joinedIDs += ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, group.GroupID);
				}
				
				System.Data.Common.DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, string.Format(generalSQL, joinedIDs), pplusConn);
				cmd.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Deletes one client locally only, with no shared copy involved.
		/// </summary>
		public void DeleteClient(System.Guid ClientID)
		{
			DeleteClient(ClientID, false, "");
		}

		/// <summary>
		/// Wraps the single ID in a list so one code path builds and runs the delete statements.
		/// </summary>
		public void DeleteClient(System.Guid ClientID, bool SyncMe, string SharedDatabase)
		{
			System.Collections.Generic.List<System.Guid> ClientIDs = new System.Collections.Generic.List<System.Guid>();
			ClientIDs.Add(ClientID);
			DeleteClient(ClientIDs, SyncMe, SharedDatabase);
		}

		/// <summary>
		/// Builds the delete statements for all clients first, runs them locally, then runs the
		/// same list again against the shared file when SyncMe is set.
		/// </summary>
		public void DeleteClient(System.Collections.Generic.List<System.Guid> ClientIDs, bool SyncMe, string SharedDatabase)
		{
			lock(m_oLockObject)
			{
				// The list outlives the local connection so the shared pass can reuse exactly the
				// same statements.
				System.Collections.Generic.List<string> CmdStrings = new System.Collections.Generic.List<string>();

                using (System.Data.Common.DbConnection DBConn = GetDBConnection())
                {

				    foreach (System.Guid ClientID in ClientIDs)
				    {
					    // Six statements per ID, in this order, so two IDs give twelve; the
					    // contact row goes first and its dependent rows follow.
					    CmdStrings.Add("delete from contacts where ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
					    CmdStrings.Add("delete from ContactPreferences where ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
					    // ContactsToClients and ContactPricingPreferences are matched on ContactID
					    // against the same client ID.
					    CmdStrings.Add("delete from ContactsToClients where ContactID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
					    CmdStrings.Add("delete from ContactsToCustomerListPriceCodes where ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
					    CmdStrings.Add("delete from ContactsToDiscountCodes where ClientID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
                        CmdStrings.Add("delete from ContactPricingPreferences where ContactID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID));
                    }

					// Statements run one by one with no transaction; an exception stops the rest,
					// leaves earlier deletes in place and skips the shared pass.
					foreach (string sTmpCmdString in CmdStrings )
					{
						System.Data.Common.DbCommand DelCmd = DBFactory.GetCommand(m_eCenterpointDBType, sTmpCmdString, DBConn);
						DelCmd.ExecuteNonQuery();
					}
                }

				// The shared copy is touched only when SyncMe is set and a path to an existing file
				// is given; a null SharedDatabase with SyncMe set throws here.
				if (SyncMe && SharedDatabase.Length > 0 && System.IO.File.Exists(SharedDatabase))
				{
					// The shared file is known to exist here, so DBConn is opened before the
					// commands below are built.
					ZALDETIA.CommonLibrary.DataProviderType eTmpCenterpointDBType = DBFactory.GetDataProviderType(SharedDatabase);
					// Provider type, connection string and password are all derived from the
					// shared file path.
					System.Data.Common.DbConnection DBConn = DBFactory.GetConnection(eTmpCenterpointDBType, DBFactory.GetConnectionString(eTmpCenterpointDBType, SharedDatabase, DBFactory.GetPassword(eTmpCenterpointDBType, SharedDatabase)));
					DBConn.Open();
					
					foreach (string sCmdString in CmdStrings)
                    {
                        // The shared pass replays the local statement text unchanged.
                        System.Data.Common.DbCommand DelCmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmdString, DBConn);
						DelCmd.ExecuteNonQuery();
                    }

					CloseDBConnection(DBConn);
				}
			}
		}

		/// <summary>
		/// Reports whether any local contact has this ship name, comparing trimmed values on both
		/// sides.
		/// </summary>
		public bool HaveContactName(string name)
		{
			lock(m_oLockObject)
			{
				bool bIsThere = false;

                System.Data.Common.DbConnection DBConn = GetDBConnection();
				System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, "select clientid from contacts where ltrim(rtrim(shipname)) = ?", DBConn);
				// The name is trimmed before binding, so a null name throws here.
				Cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "shipname", name.Trim()));
                System.Data.Common.DbDataReader dr = Cmd.ExecuteReader();
				// Only the first row is read; one match is enough for true.
				if (dr.Read())
					bIsThere = true;
				dr.Close();
                CloseDBConnection(DBConn);

				return bIsThere;
			}
		}

		/// <summary>
		/// Returns the first local contact ID whose IntegrationID matches, or Guid.Empty when none
		/// does; unlike the name lookups it takes no lock.
		/// </summary>
		public System.Guid GetContactIDFromIntegration(string IntegrationID)
		{
			System.Guid tmpGuid = System.Guid.Empty;

            System.Data.Common.DbConnection DBConn = GetDBConnection();
            System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, "select clientid from contacts where IntegrationID = ?", DBConn);
            // A null IntegrationID is bound as an empty string rather than as a null parameter.
            Cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "IntegrationID", IntegrationID ?? string.Empty));
            System.Data.Common.DbDataReader dr = Cmd.ExecuteReader();
			if (dr.Read())
			{
				tmpGuid = dr.GetGuid(0);
			}
			dr.Close();
            CloseDBConnection(DBConn);

			return tmpGuid;
		}

		/// <summary>
		/// Same lookup as GetContactIDFromIntegration but collects every matching ID; the list is
		/// empty when nothing matches.
		/// </summary>
		public System.Collections.Generic.List<System.Guid> GetContactIDListFromIntegration(string IntegrationID)
		{
			System.Collections.Generic.List<System.Guid> tmpGuid = new System.Collections.Generic.List<System.Guid>();

			using (System.Data.Common.DbConnection DBConn = GetDBConnection())
			{
				// The using blocks dispose the reader, command and connection even when a read
				// throws.
				using (System.Data.Common.DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, "select clientid from contacts where IntegrationID = ?", DBConn))
				{
					dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "IntegrationID", IntegrationID ?? string.Empty));
					using (System.Data.Common.DbDataReader dr = dbCmd.ExecuteReader())
					{
						while (dr.Read())
						{
							tmpGuid.Add(dr.GetGuid(0));
						}
					}
				}
			}

			return tmpGuid;
		}

		/// <summary>
		/// Returns the ID of the first contact whose trimmed ship name equals the trimmed name, or
		/// Guid.Empty; with several matches the row order decides, since the query has no ORDER BY.
		/// </summary>
		public System.Guid GetContactID(string name)
		{
			lock(m_oLockObject)
			{
				System.Guid ID;
				ID = System.Guid.Empty;

                System.Data.Common.DbConnection DBConn = GetDBConnection();
				System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, "select clientid from contacts where ltrim(rtrim(shipname)) = ?", DBConn);
				Cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "shipname", name.Trim()));
                System.Data.Common.DbDataReader dr = Cmd.ExecuteReader();
				if (dr.Read())
					ID = dr.GetGuid(0);
				dr.Close();
                CloseDBConnection(DBConn);

				return ID;
			}
		}

		/// <summary>
		/// Passes the contact's current ClientID as SharedGuid, so an existing ID is kept and only
		/// an empty one gets a fresh Guid.
		/// </summary>
		public void AddClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD)
		{
			AddClient(ref oCD, false, "", false, oCD.ClientID, null);
		}

		public void AddClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced, System.Guid SharedGuid)
		{
			AddClient(ref oCD, SyncMe, SharedDatabase, PreSynced, SharedGuid, null);
		}

        /// <summary>
        /// Adds a caller-supplied local connection; null makes AddClient open and close its own.
        /// </summary>
        public void AddClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced, System.Guid SharedGuid, System.Data.Common.DbConnection LocalConnection)
		{
            AddClient(ref oCD, SyncMe, SharedDatabase, PreSynced, SharedGuid, LocalConnection, "");
        }

        /// <summary>
        /// Assigns the ID, optionally pushes the contact to the shared file first, then writes the
        /// local row in two passes and saves the dependent data on the same connection.
        /// </summary>
        public void AddClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced, System.Guid SharedGuid, System.Data.Common.DbConnection LocalConnection, string sEncryptionKey)
        {
            // Lock is re-entrant, so the nested lock in HaveContactName and GetContactID during
            // SyncContact does not block this thread.
            lock (m_oLockObject)
            {
                System.Guid NewID;
                // An empty SharedGuid gets a new Guid; any other value is used as is, which lets
                // shared contacts keep their IDs locally.
                if (SharedGuid == System.Guid.Empty)
                    NewID = System.Guid.NewGuid();
                else
                    NewID = SharedGuid;

                oCD.ClientID = NewID;

                bool bSyncOk = false;
                // The shared write happens before the local one so its result can set the Synced
                // flag below; UseServerContacts turns the shared push off entirely.
                if (SyncMe && !m_oAppConfig.UseServerContacts)
                {
                    string sErrors;
                    bSyncOk = SyncContact(oCD, SharedDatabase, out sErrors);
                }

                System.Data.Common.DbCommand Cmd;
                System.Data.DataSet ds;
                System.Data.DataRow dr;

                bool bContactCreated = false;
                // bContactCreated records ownership: only a connection opened here is closed at
                // the end.
                if (LocalConnection == null)
                {
                    LocalConnection = GetDBConnection();
                    bContactCreated = true;
                }

                // The select is keyed on oCD.ClientID, which now holds NewID.
                string sCmd = GetContactsCmdStringForUpdate(oCD);
                Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, LocalConnection);
                Cmd.CommandType = System.Data.CommandType.Text;

                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {

                    ds = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    // AddWithKey loads the key schema into the table, which the generated update
                    // and insert commands rely on.
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(ds, "contacts");

                    // No row means an insert, one row means this add overwrites an existing
                    // contact with the same ID.
                    if (ds.Tables[0].Rows.Count == 0)
                        dr = ds.Tables[0].NewRow();
                    else
                        dr = ds.Tables[0].Rows[0];

                    FillClientRow(ref dr, oCD, sEncryptionKey);

                    // Synced becomes 1 when the shared write succeeded or the caller says the data
                    // already came from there; otherwise null, which makes SyncStaleContacts pick
                    // the contact up later.
                    if (bSyncOk || PreSynced)
                        dr["Synced"] = System.Convert.ToInt32(true);
                    else
                        dr["Synced"] = System.DBNull.Value;

                    // ClientID is set only on a new row, since an existing row already carries it.
                    if (ds.Tables[0].Rows.Count == 0)
                    {
                        dr["ClientID"] = NewID;
                        ds.Tables[0].Rows.Add(dr);
                    }
                    // This update must run before the general-data pass, whose select would
                    // otherwise find no row for a new contact.
                    DA.Update(ds, "contacts");
                }

                sCmd = GetContactsGeneralCmdStringForUpdate(oCD);
                Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, LocalConnection);
                Cmd.CommandType = System.Data.CommandType.Text;
                
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {

                    ds = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(ds, "contacts");

                    // After the insert above the general select normally finds the row and updates
                    // it in place.
                    if (ds.Tables[0].Rows.Count == 0)
                        dr = ds.Tables[0].NewRow();
                    else
                        dr = ds.Tables[0].Rows[0];

                    FillClientRowGeneralData(ref dr, oCD);

                    DA.Update(ds, "contacts");
                }

                // Extra data is saved after both contact passes so the contact row exists first.
                SaveJobInfoAndExtraData(oCD, LocalConnection);
                // Puts ClientID back to the chosen ID before the disclaimer, preferences and
                // client links are saved under it.
                if (SharedGuid != System.Guid.Empty)
                    oCD.ClientID = NewID;
                // Disclaimer and preferences are saved only when the contact carries preferences.
                if (oCD.HavePreferences)
                {
                    SaveContactDisclaimer(oCD.ClientID, oCD.DisclaimerPreference, LocalConnection);
                    SaveContactPreferences(oCD, LocalConnection);
                    SaveDiscountCodePreferences(oCD, LocalConnection);
                }

                SaveContactClients(oCD, LocalConnection);

                // After a successful push, other unsynced local contacts are pushed too; their
                // error text is written into sCmd and not used further.
                if (bSyncOk && !m_oAppConfig.UseServerContacts)
                {
                    SyncStaleContacts(SharedDatabase, LocalConnection, out sCmd);
                }
                if (bContactCreated)
                    CloseDBConnection(LocalConnection);
            }
        }

        /// <summary>
        /// Selects the first group of contact columns for one client; the ID is embedded as a
        /// quoted string literal rather than bound as a parameter.
        /// </summary>
        private string GetContactsCmdStringForUpdate(ZALDETIA.CommonLibrary.ClientsStruct oCD)
        {
            return "Select" +
                " ClientID, UserID" +
                ", ShipName, ShipAddr1, ShipAddr2, ShipCity, ShipZip, ShipState, ShipPhone, ShipFax, ShipCustomerInfo" +

                ", BillName, BillAddr1, BillAddr2, BillCity, BillZip, BillState, BillPhone, BillFax, BillCustomerInfo" +
                ", Tax1, Tax2, BillingAsShip, IntegrationID, HavePreferences, Disclaimer, Lot, ShipCountry, BillCountry, ShipCounty, BillCounty" +
                ", Synced, ShipPaymentTerm, CreditHold" +

                ", EShipName, EShipAddr1, EShipAddr2, EShipCity, EShipZip, EShipState, EShipPhone, EShipFax, EShipCustomerInfo, EShipCountry, EShipCounty" +
                ", EBillName, EBillAddr1, EBillAddr2, EBillCity, EBillZip, EBillState, EBillPhone, EBillFax, EBillCustomerInfo, EBillCountry, EBillCounty" +
                ", LastUpdated, ShipDiscount, CustAccountID, ShipBrandDiscountsComp, ClientDisclaimerID" +
                ", ShipPhoneCountry, ShipPhoneAreaCode, ShipPhoneNumber, ShipPhoneExtension, ShipFaxCountry, ShipFaxAreaCode, ShipFaxNumber, ShipFaxExtension" +
                ", BillPhoneCountry, BillPhoneAreaCode, BillPhoneNumber, BillPhoneExtension, BillFaxCountry, BillFaxAreaCode, BillFaxNumber, BillFaxExtension" +
                ", ShipFirstName, ShipLastName" +
                ", ShipEmail" +
                ", LastServerUpdate" +

                ", BillEmail" +
                ", OracleAccountNumber" +
                ", OracleCustomerNumber" +
                ", BillMobilePhone, ShipMobilePhone" +

                // Remainder of table fields are in GetContactsGeneralCmdStringForUpdate
                " from contacts where Clientid = '" + oCD.ClientID.ToString() + "'";
        }

        /// <summary>
        /// Selects ClientID plus the general-data columns for the same client, used by the second
        /// write pass.
        /// </summary>
        private string GetContactsGeneralCmdStringForUpdate(ZALDETIA.CommonLibrary.ClientsStruct oCD)
        {
            return "Select" +
                " ClientID" +
                ", GenName, GenAddress, GenCity, GenState, GenZip, GenPhone, GenCellPhone, GenBusinessPhone, GenFax, GenEmail" +
                ", GenName2, GenAddress2, GenCity2, GenState2, GenZip2, GenPhone2, GenCellPhone2, GenBusinessPhone2, GenFax2, GenEmail2" +
                ", GenSalesPerson, GenShippingZone, GenDirections" +
                ", GenLeadSource" +
                " from contacts where Clientid = '" + oCD.ClientID.ToString() + "'";
        }

        /// <summary>
        /// Pushes a contact to the shared file with an empty encryption string.
        /// </summary>
        public bool SyncContact(ZALDETIA.CommonLibrary.ClientsStruct oCD, string SharedDatabase, out string ErrorMsg)
        {
            return SyncContact(oCD, SharedDatabase, "", out ErrorMsg);
        }

        /// <summary>
        /// Writes one contact to the shared file and returns true, or false with ErrorMsg set when
        /// any step throws.
        /// </summary>
        public bool SyncContact(ZALDETIA.CommonLibrary.ClientsStruct oCD, string SharedDatabase, string EncryptionString, out string ErrorMsg)
        {
            bool rtnVal = true;

            System.Data.Common.DbConnection native = null;
            ErrorMsg = string.Empty;

            try
            {
                // The shared connection is opened only when the file exists; otherwise native
                // stays null.
                if (System.IO.File.Exists(SharedDatabase))
                {
                    ZALDETIA.CommonLibrary.DataProviderType eTmpCenterpointDBType = DBFactory.GetDataProviderType(SharedDatabase);
                    native = DBFactory.GetConnection(eTmpCenterpointDBType, DBFactory.GetConnectionString(eTmpCenterpointDBType, SharedDatabase, DBFactory.GetPassword(eTmpCenterpointDBType, SharedDatabase)));
                    native.Open();
                }
                // The name lookups run through GetDBConnection, not through native.
                if (HaveContactName(oCD.ShipName))
                {
                    System.Guid SharedGuid = GetContactID(oCD.ShipName);
                    if (SharedGuid != oCD.ClientID)
                    {
                        // Yes adopts the existing contact's ID so its record is updated; No keeps
                        // this contact's own ID so it is written as another contact.
                        if (System.Windows.Forms.MessageBox.Show(LocalDataAccessResources.Strings.TheContact + oCD.ShipName + LocalDataAccessResources.Strings.AlreadyExistsInTheSharedDatabaseWouldYouLikeToUpdateTheExistingContactIfYouChooseNoThisContactWillBeAddedAsANewContact, LocalDataAccessResources.Strings.Import, System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                        {
                            oCD.ClientID = SharedGuid;
                        }
                    }
                }

                string sCmd = GetContactsCmdStringForUpdate(oCD);
                System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, native);
                Cmd.CommandType = System.Data.CommandType.Text;
                System.Data.DataSet dsFull = new System.Data.DataSet();
                System.Data.DataRow dr;

                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {

                    // Tracks whether the fetched row must be appended to the table before the
                    // update.
                    bool bInUpdateMode = false;
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(dsFull, "contacts");
                    if (dsFull.Tables[0].Rows.Count > 0)
                    {
                        dr = dsFull.Tables[0].Rows[0];
                        bInUpdateMode = true;
                    }
                    else
                    {
                        dr = dsFull.Tables[0].NewRow();
                        bInUpdateMode = false;
                    }

                    FillClientRow(ref dr, oCD, EncryptionString);

                    // LastUpdated is stamped with the current local time; GetSharedContacts
                    // compares this column with its stored timestamp.
                    dr["ClientID"] = oCD.ClientID;
                    dr["LastUpdated"] = System.DateTime.Now;
                    if (!bInUpdateMode)
                        dsFull.Tables[0].Rows.Add(dr);

                    DA.Update(dsFull, "contacts");
                }

                sCmd = GetContactsGeneralCmdStringForUpdate(oCD);
                Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, native);
                Cmd.CommandType = System.Data.CommandType.Text;
                
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {

                    dsFull = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(dsFull, "contacts");
                    // Rows[0] is taken without a count check because the first pass has just
                    // written this ClientID.
                    dr = dsFull.Tables[0].Rows[0];

                    FillClientRowGeneralData(ref dr, oCD);

                    DA.Update(dsFull, "contacts");
                }

                // The disclaimer is saved even when HavePreferences is false; preferences are not.
                SaveContactDisclaimer(oCD.ClientID, oCD.DisclaimerPreference, native);

                if (oCD.HavePreferences)
                {
                    SaveContactPreferences(oCD, native);
                    SaveDiscountCodePreferences(oCD, native);
                }

            }
            catch (System.Exception e)
            {
                // The message reads "Error syncing ", then SystemNameContactSingular, the ship
                // name, a colon and the exception text.
                rtnVal = false;
                ErrorMsg = "Error syncing " + m_oAppConfig.SystemNameContactSingular + " " + oCD.ShipName + ": " + e.Message;
            }
            finally
            {
                // Closes the shared connection only if it was created and is still open, on
                // success and on failure alike.
                if (native != null && native.State == System.Data.ConnectionState.Open)
                {
                    CloseDBConnection(native);
                }
            }
            return rtnVal;
        }

        /// <summary>
        /// Opens a local connection for the push and closes it afterwards.
        /// </summary>
        public bool SyncStaleContacts(string SharedDatabase, out string ErrorMsg)
        {
            System.Data.Common.DbConnection DBConn;
            DBConn = GetDBConnection();
            bool bSynced = SyncStaleContacts(SharedDatabase, DBConn, out ErrorMsg);
            CloseDBConnection(DBConn);
            return bSynced;
        }

        /// <summary>
        /// Pushes every local contact whose Synced flag is not true, marking each success and
        /// collecting one error line per failure.
        /// </summary>
        public bool SyncStaleContacts(string SharedDatabase, System.Data.Common.DbConnection LocalConnection, out string ErrorMsg)
        {
            bool rtnVal = true;
            System.Text.StringBuilder sbErrors = new System.Text.StringBuilder();

            // A null Synced counts as stale alongside any value other than true.
            string cmdString = "Select ClientID from contacts where Synced <> true OR Synced IS NULL";
            System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
            Cmd.CommandType = System.Data.CommandType.Text;
            System.Data.DataSet ds = new System.Data.DataSet();
            using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
            {
                DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                DA.Fill(ds, "contacts");

            }
            foreach (System.Data.DataRow dr in ds.Tables[0].Rows)
            {

                // The full contact is loaded by ID with GetClientInfo before being pushed.
                ZALDETIA.CommonLibrary.ClientsStruct tmpStruct = new ZALDETIA.CommonLibrary.ClientsStruct();
                tmpStruct.ClientID = (System.Guid)dr["ClientID"];
                GetClientInfo(ref tmpStruct);
                string ErrorString;
                // A failed contact keeps its flag and the loop goes on, so one bad record does not
                // stop the rest.
                if (SyncContact(tmpStruct, SharedDatabase, out ErrorString))
                    MarkAsSynced(tmpStruct.ClientID, LocalConnection);
                else
                {
                    rtnVal = false;
                    sbErrors.AppendLine(tmpStruct.ShipName + ": " + ErrorString);
                }
            }
            // ErrorMsg is empty exactly when every contact succeeded.
            ErrorMsg = sbErrors.ToString();
            return rtnVal;
        }

        /// <summary>
        /// Sets Synced to 1 on one local contact through an adapter round trip on the given
        /// connection.
        /// </summary>
        private void MarkAsSynced(System.Guid ID, System.Data.Common.DbConnection LocalConnection)
        {
            string cmdString = "Select ClientID, Synced from contacts where ClientID = '" + ID.ToString() + "'";
            System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
            Cmd.CommandType = System.Data.CommandType.Text;
            using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
            {
                System.Data.DataSet ds = new System.Data.DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                DA.Fill(ds, "contacts");

                // Rows[0] throws if the contact is not in the local table; Convert.ToInt32(true)
                // is 1.
                ds.Tables[0].Rows[0]["Synced"] = System.Convert.ToInt32(true);
                DA.Update(ds, "contacts");
            }
        }

        /// <summary>
        /// Copies shared contacts into the local table, either all after wiping local contacts or
        /// only those changed since the stored timestamp.
        /// </summary>
        public bool GetSharedContacts(string SharedDatabase, bool ClearLocal, System.Data.Common.DbConnection LocalConnection, out string ErrorMsg)
        {
            bool rtnVal = true;

            bool bCreatedConn = false;
            ErrorMsg = string.Empty;
            if (LocalConnection == null)
            {
                LocalConnection = GetDBConnection();
                bCreatedConn = true;
            }

            System.DateTime dtTimeStamp = new System.DateTime();
            System.Data.DataSet ds = new System.Data.DataSet();
            // ClearLocal deletes every local contact row, so every shared contact is then added
            // afresh.
            if (ClearLocal)
            {
                string cmdString = "Delete from contacts";
                System.Data.Common.DbCommand SCmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
                SCmd.CommandType = System.Data.CommandType.Text;
                SCmd.ExecuteNonQuery();
            }
            else
            {
                // Otherwise the stored timestamp is read and the local IDs loaded, to tell edits
                // from adds below.
                dtTimeStamp = GetContactTimeStamp(LocalConnection);
                string cmdString = "Select clientid from contacts";
                System.Data.Common.DbCommand SCmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
                SCmd.CommandType = System.Data.CommandType.Text;
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, SCmd))
                {
                    // AddWithKey gives the table its primary key, which Rows.Contains below needs.
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);

                    DA.Fill(ds, "contacts");
                }
            }

            System.Data.Common.DbConnection SharedCon = null;
            try
            {
                // The provider type stays at its default when the file is missing; SharedCon then
                // stays null.
                ZALDETIA.CommonLibrary.DataProviderType eTmpCenterpointDBType = new ZALDETIA.CommonLibrary.DataProviderType();
                if (System.IO.File.Exists(SharedDatabase))
                {
                    eTmpCenterpointDBType = DBFactory.GetDataProviderType(SharedDatabase);
                    SharedCon = DBFactory.GetConnection(eTmpCenterpointDBType, DBFactory.GetConnectionString(eTmpCenterpointDBType, SharedDatabase, DBFactory.GetPassword(eTmpCenterpointDBType, SharedDatabase)));
                    SharedCon.Open();
                }
                string cmdString = "Select ClientID from contacts";
                // A default timestamp, as after ClearLocal or a failed read, means no filter, so
                // every shared contact is copied.
                if (dtTimeStamp != System.DateTime.MinValue)
                    cmdString += " where LastUpdated > " + DBFactory.GetDateSyntax(eTmpCenterpointDBType, dtTimeStamp.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));

                System.Data.Common.DbCommand GCmd = DBFactory.GetCommand(eTmpCenterpointDBType, cmdString, SharedCon);
                GCmd.CommandType = System.Data.CommandType.Text;

                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(eTmpCenterpointDBType, GCmd))
                {

                    DBFactory.BuildCommand(eTmpCenterpointDBType, DA);
                    System.Data.DataSet dsGetFrom = new System.Data.DataSet();
                    DA.Fill(dsGetFrom, "contacts");

                    foreach (System.Data.DataRow dr in dsGetFrom.Tables[0].Rows)
                    {
                        ZALDETIA.CommonLibrary.ClientsStruct tmpStruct = new ZALDETIA.CommonLibrary.ClientsStruct();
                        tmpStruct.ClientID = (System.Guid)dr["ClientID"];
                        // Each shared contact is read in full from the shared connection before
                        // being written locally.
                        GetClientInfo(ref tmpStruct, SharedCon);
                        bool bIsThere = false;
                        if (!ClearLocal)
                        {
                            if (ds.Tables[0].Rows.Count > 0)
                            {
                                // A contact counts as present only when its ID is among the local
                                // IDs loaded above.
                                bIsThere = ds.Tables[0].Rows.Contains(tmpStruct.ClientID);
                            }
                        }
                        // Both calls pass SyncMe false and PreSynced true, so nothing is pushed
                        // back and the local Synced flag is set to 1.
                        if (bIsThere)
                            EditClient(ref tmpStruct, false, "", true, LocalConnection);
                        else
                            AddClient(ref tmpStruct, false, "", true, tmpStruct.ClientID, LocalConnection);
                        // Disclaimer and preferences are saved here as well, after the add or edit
                        // has written them once.
                        SaveContactDisclaimer(tmpStruct.ClientID, tmpStruct.DisclaimerPreference, LocalConnection);
                        if (tmpStruct.HavePreferences)
                        {
                            SaveContactPreferences(tmpStruct, LocalConnection);
                            SaveDiscountCodePreferences(tmpStruct, LocalConnection);
                        }
                    }
                }

                // The stored timestamp advances only on incremental runs, and only after every
                // changed contact was copied without an exception.
                if (!ClearLocal)
                {
                    cmdString = "Update MachineID set ContactTimeStamp = " + DBFactory.GetDateSyntax(m_eCenterpointDBType, System.DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture));
                    System.Data.Common.DbCommand SCmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
                    SCmd.CommandType = System.Data.CommandType.Text;
                    SCmd.ExecuteNonQuery();
                }
            }
            catch (System.Exception e)
            {
                rtnVal = false;
                ErrorMsg = e.Message;
            }
            finally
            {
                if (SharedCon != null && SharedCon.State == System.Data.ConnectionState.Open)
                {
                    CloseDBConnection(SharedCon);
                }

                // The local connection is closed only when this method opened it.
                if (bCreatedConn && LocalConnection.State == System.Data.ConnectionState.Open)
                {
                    CloseDBConnection(LocalConnection);
                }
            }

            return rtnVal;
        }

        /// <summary>
        /// Reads ContactTimeStamp from the first MachineID row; any failure, such as no row or a
        /// null value, is swallowed and the default DateTime is returned.
        /// </summary>
        private System.DateTime GetContactTimeStamp(System.Data.Common.DbConnection LocalConnection)
        {
            System.DateTime rtnVal = new System.DateTime();
            bool bCreatedConn = false;
            try
            {
                // A null connection makes this method open its own and close it in the finally
                // block.
                if (LocalConnection == null)
                {
                    bCreatedConn = true;
                    LocalConnection = GetDBConnection();
                }

                string cmdString = "Select * from MachineID";
                System.Data.Common.DbCommand Cmd = DBFactory.GetCommand(m_eCenterpointDBType, cmdString, LocalConnection);
                Cmd.CommandType = System.Data.CommandType.Text;
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {

                    System.Data.DataSet ds = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.Fill(ds, "MachineID");
                    rtnVal = (System.DateTime)ds.Tables[0].Rows[0]["ContactTimeStamp"];
                }
            }
            catch
            {
            }
            finally
            {
                if (bCreatedConn && LocalConnection != null)
                {
                    if (LocalConnection.State == System.Data.ConnectionState.Open)
                        CloseDBConnection(LocalConnection);
                }
            }
            return rtnVal;
        }

        /// <summary>
        /// Updates a contact locally only, with no shared push and no pre-synced mark.
        /// </summary>
        public void EditClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD)
        {
            EditClient(ref oCD, false, "", false, null);
        }

        public void EditClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced)
        {
            EditClient(ref oCD, SyncMe, SharedDatabase, PreSynced, null);
        }

		/// <summary>
		/// Adds a caller-supplied local connection; null makes EditClient open and close its own.
		/// </summary>
		public void EditClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced, System.Data.Common.DbConnection LocalConnection)
		{
            EditClient(ref oCD, SyncMe, SharedDatabase, PreSynced, LocalConnection, "");
        }

        /// <summary>
        /// Same flow as AddClient but for a contact that must already exist locally: optional
        /// shared push first, then the two update passes and dependent data.
        /// </summary>
        public void EditClient(ref ZALDETIA.CommonLibrary.ClientsStruct oCD, bool SyncMe, string SharedDatabase, bool PreSynced, System.Data.Common.DbConnection LocalConnection, string sEncryptionKey)
        {
            lock (m_oLockObject)
            {
                bool bSyncOk = false;
                if (SyncMe && !m_oAppConfig.UseServerContacts)
                {
                    string sErrors;
                    bSyncOk = SyncContact(oCD, SharedDatabase, out sErrors);
                }

                System.Data.Common.DbCommand Cmd;
                System.Data.DataSet ds;
                System.Data.DataRow dr;

                bool bContactCreated = false;
                if (LocalConnection == null)
                {
                    LocalConnection = GetDBConnection();
                    bContactCreated = true;
                }

                string sCmd = GetContactsCmdStringForUpdate(oCD);
                Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, LocalConnection);
                Cmd.CommandType = System.Data.CommandType.Text;
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {
                    ds = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(ds, "contacts");

                    // No count check: editing a contact absent from the local table throws here.
                    dr = ds.Tables[0].Rows[0];

                    // Unlike SyncContact, the edit leaves LastUpdated as FillClientRow sets it and
                    // does not stamp it here.
                    FillClientRow(ref dr, oCD, sEncryptionKey);

                    if (bSyncOk || PreSynced)
						dr["Synced"] = System.Convert.ToInt32(true);
					else
						dr["Synced"] = System.DBNull.Value;

                    DA.Update(ds, "contacts");
                }

                sCmd = GetContactsGeneralCmdStringForUpdate(oCD);
                Cmd = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, LocalConnection);
                Cmd.CommandType = System.Data.CommandType.Text;
                using (System.Data.Common.DbDataAdapter DA = DBFactory.GetDataAdapter(m_eCenterpointDBType, Cmd))
                {
                    ds = new System.Data.DataSet();
                    DBFactory.BuildCommand(m_eCenterpointDBType, DA);
                    DA.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
                    DA.Fill(ds, "contacts");
                    dr = ds.Tables[0].Rows[0];
                    FillClientRowGeneralData(ref dr, oCD);
                    DA.Update(ds, "contacts");
                }

                // The disclaimer is saved on every edit, while AddClient saves it only when the
                // contact has preferences.
                SaveJobInfoAndExtraData(oCD, LocalConnection);
                SaveContactDisclaimer(oCD.ClientID, oCD.DisclaimerPreference, LocalConnection);
                if (oCD.HavePreferences)
                {
                    SaveContactPreferences(oCD, LocalConnection);
                    SaveDiscountCodePreferences(oCD, LocalConnection);
                }

                SaveContactClients(oCD, LocalConnection);

                // After a successful push the remaining unsynced contacts are pushed too; their
                // error text is discarded.
                if (bSyncOk && !m_oAppConfig.UseServerContacts)
                {
                    string sCmdStr;
                    SyncStaleContacts(SharedDatabase, LocalConnection, out sCmdStr);
                }
                // Only a connection opened by this method is closed here.
                if (bContactCreated)
                    CloseDBConnection(LocalConnection);
            }
        }
	}
}
