/*
 * Reads and writes client, brand, job-site and quote-verification data in SQL Server, mostly
 * through stored procedures. Most methods run their database work inside a delegate given to
 * m_oRetry, or to m_oRetryNoEnlist for client names. That object hands the delegate a connection
 * and, in the two-argument form, a transaction. Most database methods also hold m_oLockObject
 * around that call, so calls on one instance that take the lock run one at a time. Several
 * quote-verification writes call SetLastUpdateTime with GetServerTime() on the same connection and
 * transaction, so the timestamp belongs to the same unit of work. History entries for hold
 * removal, hold completion and status changes are saved afterwards through _historyService, and
 * every GetAllClients overload only chooses the flags that MasterGetAllClients turns into
 * procedure parameters.
 */
#region Using directives

using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Web.UI;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		/// <summary>
		/// Deletes one ship-to address row by its ID with an inline parameterized statement inside
		/// a retried transaction, without taking m_oLockObject. The affected-row count is ignored,
		/// so an ID that matches no row passes without any error from this code.
		/// </summary>
		public override  void DeleteClientShipping(System.Guid ID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand oCom = new SqlCommand("DELETE FROM ClientsShipAddresses WHERE ID = @ShipID", conn, trans))
                {
                    oCom.Parameters.AddWithValue("@ShipID", ID);
                    oCom.CommandTimeout = CommandTimeOut;
                    oCom.ExecuteNonQuery();
                }
            });

            // The ERP notification runs only after the delete delegate has returned, and only when
            // SyncClientDataToERP is set. It is not part of the delete's transaction.
            if (AppConfig.DataSyncConfiguration.SyncClientDataToERP)
            {
                SendClientShipAddressDelete(ID);
            }
        }

        /// <summary>
        /// Builds a CPBrandList from dbo.GetAllBrands with one CPBrand per row, and passes
        /// ActiveBrandsOnly straight to the procedure, which does the filtering. Unlike most
        /// methods here, the lock is taken inside the delegate, so it covers only the query and the
        /// reading of rows.
        /// </summary>
        public override CPBrandList GetAllBrands(bool ActiveBrandsOnly)
        {
            return m_oRetry.ExecuteWithRetry<CPBrandList>((conn) =>
            {
                CPBrandList oBrands = new CPBrandList();

                lock (m_oLockObject)
                {
                    CPBrand oBrand = null;

                    using (SqlCommand oCommand = new SqlCommand("dbo.GetAllBrands", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;

                        oCommand.Parameters.AddWithValue("@ActiveBrandsOnly", ActiveBrandsOnly);

                        using (SqlDataReader oBrandsReader = oCommand.ExecuteReader())
                        {
                            while (oBrandsReader.Read())
                            {
                                oBrand = new CPBrand();
                                // BrandID is parsed from the column's text, so a DBNull value,
                                // whose ToString is an empty string, makes Int32.Parse throw a
                                // FormatException.
                                oBrand.BrandID = Int32.Parse(oBrandsReader["BrandID"].ToString());
                                oBrand.DisplayName = oBrandsReader["DisplayName"].ToString();

                                // Status, PKVendorBackendName and ProductTreeImageLocation are set
                                // only when their column is not DBNull; otherwise they keep
                                // whatever a new CPBrand holds. The status number is cast to
                                // BrandStatus without checking that it names a member.
                                if (oBrandsReader["BrandStatus"] != DBNull.Value)
                                {
                                    oBrand.Status = (BrandStatus)Int32.Parse(oBrandsReader["BrandStatus"].ToString());
                                }

                                if (oBrandsReader["PKVendorBackendName"] != DBNull.Value)
                                {
                                    oBrand.PKVendorBackendName = oBrandsReader["PKVendorBackendName"].ToString();
                                }

                                if (oBrandsReader["ProductTreeImageLocation"] != DBNull.Value)
                                {
                                    oBrand.ProductTreeImageLocation = oBrandsReader["ProductTreeImageLocation"].ToString();
                                }

                                oBrands.Add(oBrand);
                            }
                        }
                    }

                    // A procedure that returns no rows gives an empty list, not null.
                    return oBrands;
                }
            });
        }

        /// <summary>
        /// Returns column 0 of the first row from dbo.GetBrandName for the given configurator type,
        /// PK version and brand. No row or a NULL value yields string.Empty, and any further rows
        /// are ignored.
        /// </summary>
        public override string GetBrandName(int ConfiguratorType, int PKVersion, int BrandID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<string>((conn) =>
                {
                    string oBrand = string.Empty;

                    using (SqlCommand oCommand = new SqlCommand("dbo.GetBrandName", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;

                        oCommand.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
                        oCommand.Parameters.AddWithValue("@PKVersion", PKVersion);
                        oCommand.Parameters.AddWithValue("@BrandID", BrandID);

                        using (SqlDataReader oReader = oCommand.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    oBrand = oReader.GetString(0);
                                }
                            }
                        }
                    }

                    return oBrand;
                });
            }
        }

        /// <summary>
        /// Creates the hold through a procedure and stamps the quote's last-update time inside the
        /// same retried transaction, while holding m_oLockObject.
        /// </summary>
        public override void CreateQuoteVerificationHold(Guid QuoteID, Guid UserID, QuoteVerificationPendingActions PendAction)
        {
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand oCom = new SqlCommand("CreateQuoteVerificationHold", conn, trans))
                    {
                        oCom.CommandType = CommandType.StoredProcedure;
                        // Values are assigned through Parameters[0], [1] and [2], which depend on
                        // the order of the Add calls. Inserting a new parameter earlier would
                        // shift every index and mis-assign the values.
                        oCom.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCom.Parameters[0].Value = QuoteID;
                        oCom.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCom.Parameters[1].Value = UserID;
                        oCom.Parameters.Add("@PendAction", SqlDbType.TinyInt);
                        // The pending action is sent as its underlying number in a TinyInt
                        // parameter.
                        oCom.Parameters[2].Value = Convert.ToInt32(PendAction);
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.ExecuteNonQuery();
                    }
                    // Writes the server-clock time as the quote's last update on the same
                    // connection and transaction, tagged with this method's name, so the hold and
                    // the timestamp are committed together.
                    SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "CreateQuoteVerificationHold");

                });
            }
        }

		/// <summary>
		/// Runs CancelQuoteVerificationHold for the quote and nothing else. Unlike create, remove
		/// and complete, it neither stamps the last-update time nor writes history.
		/// </summary>
		public override void CancelQuoteVerificationHold(System.Guid QuoteID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand oCom = new SqlCommand("CancelQuoteVerificationHold", conn, trans))
                    {
                        oCom.CommandType = CommandType.StoredProcedure;
                        oCom.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCom.Parameters[0].Value = QuoteID;
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.ExecuteNonQuery();
                    }
                });
            }
		}

		/// <summary>
		/// The UserID argument goes only to the procedure. The history entry below is saved with
		/// this instance's UserID and MachineID properties, which are read through this, so the
		/// parameter name does not affect them.
		/// </summary>
		public override void RemoveQuoteVerificationHold(System.Guid QuoteID, System.Guid UserID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand oCom = new SqlCommand("RemoveQuoteVerificationHold", conn, trans))
                    {
                        oCom.CommandType = CommandType.StoredProcedure;
                        oCom.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCom.Parameters[0].Value = QuoteID;
                        oCom.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCom.Parameters[1].Value = UserID;
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.ExecuteNonQuery();
                    }
                    SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "RemoveQuoteVerificationHold");
                });
            }


			// The history entry is built and saved only after the locked, retried block has
			// returned. It goes through _historyService instead of the transaction, so it is a
			// separate write from the hold removal.
			HistoryEntry oEntry = new HistoryEntry();
			oEntry.ID			= Guid.NewGuid();
			oEntry.QuoteID		= QuoteID;
			oEntry.HistoryAction= HistoryAction.QuickHistory;
			oEntry.Note			= "Quote verification hold removed";
			_historyService.SaveQuoteHistory(oEntry, this.UserID, this.MachineID, System.DateTime.MinValue );
		}

		/// <summary>
		/// Records a line-item history entry saying the BOM was regenerated. Nothing goes to the
		/// database directly; SaveLineItemHistory does the write, and the user name is looked up
		/// from the instance's gUserID.
		/// </summary>
		public override void AddLineItemMasterBomUpdateHistory(System.Guid QuoteID , System.Guid LineItemID, System.Guid UserID, int MasterNumber, int MinorNumber, int pkVersion)
		{
			
			HistoryEntryLineItem oEntry = new HistoryEntryLineItem(LineItemHistoryTypes.QuickChange);
			oEntry.ID			= Guid.NewGuid();
			oEntry.QuoteID		= QuoteID;
			oEntry.LineItemID	= LineItemID;
			oEntry.MachineID	= this.gMachineID;
			oEntry.Sequence		= 1;
			// An empty gUserID gives an empty UserName instead of a GetUserName lookup.
			if(this.gUserID != System.Guid.Empty)
				oEntry.UserName		= GetUserName(this.gUserID);
			else
				oEntry.UserName = string.Empty;
			// Old and new master and minor numbers receive the same arguments, so the entry shows
			// the numbering unchanged. For example, MasterNumber 12 and MinorNumber 3 are stored
			// as both old and new values.
			oEntry.NewMasterNumber = MasterNumber;
			oEntry.NewMinorNumber= MinorNumber;
			oEntry.OldMasterNumber = MasterNumber;
			oEntry.OldMinorNumber = MinorNumber;
			oEntry.HistoryAction= HistoryAction.VerificationUpdateBom;
			// With pkVersion 7 the note reads "BOM has been regenerated using PK [7]".
			oEntry.Note			= "BOM has been regenerated using PK [" + pkVersion.ToString() + "]";
			_historyService.SaveLineItemHistory(oEntry, this.UserID, System.DateTime.MinValue);
		}
		
		/// <summary>
		/// Builds the same kind of line-item entry as the BOM method, but with the
		/// VerificationComplete action and its own note. Here GetUserName is called with gUserID
		/// even when that is Guid.Empty, with no check.
		/// </summary>
		public override void AddLineItemMasterVerificationHoldHistory(System.Guid QuoteID , System.Guid LineItemID, System.Guid UserID, int MasterNumber, int MinorNumber)
		{
			
			HistoryEntryLineItem oEntry = new HistoryEntryLineItem(LineItemHistoryTypes.QuickChange);
			oEntry.ID			= Guid.NewGuid();
			oEntry.QuoteID		= QuoteID;
			oEntry.LineItemID	= LineItemID;
			oEntry.MachineID	= this.gMachineID;
			oEntry.Sequence		= 1;
			oEntry.UserName		= GetUserName(this.gUserID);
			oEntry.NewMasterNumber = MasterNumber;
			oEntry.NewMinorNumber= MinorNumber;
			oEntry.OldMasterNumber = MasterNumber;
			oEntry.OldMinorNumber = MinorNumber;
			oEntry.HistoryAction= HistoryAction.VerificationComplete;
			oEntry.Note			= "verification hold completed";
			_historyService.SaveLineItemHistory(oEntry, this.UserID, System.DateTime.MinValue);
		}

		/// <summary>
		/// Deletes the hold through the private helper and stamps the last-update time in one
		/// transaction. A quote history note is then saved through _historyService outside that
		/// transaction.
		/// </summary>
		public override void CompleteQuoteVerificationHold(System.Guid QuoteID, System.Guid UserID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {

                    // The private overload is used so that the delete shares this delegate's
                    // connection and transaction with SetLastUpdateTime.
                    DeleteQuoteVerificationHold(QuoteID, conn, trans);
                    SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "CompleteQuoteVerificationHold");

                });
            }
            HistoryEntry oEntry = new HistoryEntry();
            oEntry.ID = Guid.NewGuid();
            oEntry.QuoteID = QuoteID;
            oEntry.HistoryAction = HistoryAction.QuickHistory;
            oEntry.Note = "Quote verification hold completed";
            _historyService.SaveQuoteHistory(oEntry, this.UserID, this.MachineID, System.DateTime.MinValue);

		}

		/// <summary>
		/// Only removes the hold row, with no timestamp and no history.
		/// CompleteQuoteVerificationHold is the path that adds both.
		/// </summary>
		public override void DeleteQuoteVerificationHold(System.Guid QuoteID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    DeleteQuoteVerificationHold(QuoteID, conn, trans);

                });
            }
		}

        /// <summary>
        /// Runs the DeleteQuoteVerificationHold procedure on a connection and transaction owned by
        /// the caller, and neither opens nor commits anything itself. Taking m_oLockObject again
        /// does not block a thread that already holds it, because Monitor locks are reentrant.
        /// </summary>
        private void DeleteQuoteVerificationHold(System.Guid QuoteID, SqlConnection oConn, SqlTransaction trans)
        {
            lock (m_oLockObject)
            {

                using (SqlCommand oCom = new SqlCommand("DeleteQuoteVerificationHold", oConn, trans))
                {
                    oCom.CommandType = CommandType.StoredProcedure;
                    oCom.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                    oCom.Parameters[0].Value = QuoteID;
                    oCom.CommandTimeout = CommandTimeOut;
                    oCom.ExecuteNonQuery();

                }
            }
        }

		/// <summary>
		/// Reads one scalar from GetQuoteVerificationPendingAction and casts it to
		/// QuoteVerificationPendingActions, all under the lock.
		/// </summary>
		public override QuoteVerificationPendingActions GetQuoteVerificationPendingActionForQuote(Guid QuoteID)
		{
			QuoteVerificationPendingActions value;

            lock (m_oLockObject)
            {
                value = (QuoteVerificationPendingActions)m_oRetry.ExecuteWithRetry<Int32>((conn) =>
                {
                    SQLSprocBuilder spBuilder = new SQLSprocBuilder("GetQuoteVerificationPendingAction");
                    spBuilder.Add("@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                    SqlCommand cmd = spBuilder.GetSQLCommand(conn);
                    // The timeout here is a fixed 90 seconds rather than CommandTimeOut.
                    cmd.CommandTimeout = 90;
                    object oPend = cmd.ExecuteScalar();
                    Int32 pend;

                    // ExecuteScalar returns null when there is no row and DBNull when the value is
                    // NULL, and both map to None's number. Otherwise a scalar of 2 becomes "2", is
                    // parsed to 2, and is then cast; a number that matches no member is still cast
                    // without error.
                    if (oPend != null && oPend != System.DBNull.Value)
                    {
                        pend = Int32.Parse(oPend.ToString());
                    }
                    else
                    {
                        pend = Convert.ToInt32(QuoteVerificationPendingActions.None);
                    }

                    return pend;
                });
            }

			return value;
		}

		/// <summary>
		/// Sets the verification status, the status user and the completed user on a line-item
		/// master in a transaction. Unlike the quote-level method, it stamps no last-update time.
		/// </summary>
		public override void SetLineItemMasterVerificationStatusFields(System.Guid LineItemMasterID, QuoteVerificationStatuses Status, System.Guid VerificationStatusModifiedUserID, System.Guid VerificationCompletedUserID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {

                    using (SqlCommand oCom = new SqlCommand("SetLineItemMasterVerificationStatusFields", conn, trans))
                    {
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.CommandType = CommandType.StoredProcedure;

                        CreateParams(oCom, "@LineItemMasterID", SqlDbType.UniqueIdentifier, LineItemMasterID);
                        // Convert.ToByte turns the enum's underlying value into a byte for the
                        // TinyInt parameter, and throws an OverflowException for values outside 0
                        // to 255.
                        CreateParams(oCom, "@VerificationStatus", SqlDbType.TinyInt, System.Convert.ToByte(Status));
                        CreateParams(oCom, "@VerificationStatusUserID", SqlDbType.UniqueIdentifier, VerificationStatusModifiedUserID);
                        CreateParams(oCom, "@VerificationCompletedUserID", SqlDbType.UniqueIdentifier, VerificationCompletedUserID);
                        oCom.ExecuteNonQuery();
                    }

                });
            }
		}

		/// <summary>
		/// Sets the same four verification fields at quote level, then stamps the quote's
		/// last-update time in the same transaction.
		/// </summary>
		public override void SetQuoteVerificationStatusFields(System.Guid QuoteID, QuoteVerificationStatuses Status, System.Guid VerificationStatusModifiedUserID, System.Guid VerificationCompletedUserID)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand oCom = new SqlCommand("SetQuoteVerificationStatusFields", conn, trans))
                    {
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.CommandType = CommandType.StoredProcedure;

                        CreateParams(oCom, "@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                        CreateParams(oCom, "@VerificationStatus", SqlDbType.TinyInt, System.Convert.ToByte(Status));
                        CreateParams(oCom, "@VerificationStatusUserID", SqlDbType.UniqueIdentifier, VerificationStatusModifiedUserID);
                        CreateParams(oCom, "@VerificationCompletedUserID", SqlDbType.UniqueIdentifier, VerificationCompletedUserID);
                        oCom.ExecuteNonQuery();
                    }
                    SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "SetQuoteVerificationStatusFields");

                });
            }
		}

		/// <summary>
		/// Sets only the status and the status user, with no completed-user field, and stamps the
		/// last-update time. When AddHistoryEntry is true, it also saves a quote history note after
		/// the transaction block.
		/// </summary>
		public override void UpdateQuoteVerificationStatus(System.Guid QuoteID, QuoteVerificationStatuses Status, System.Guid UserID, bool AddHistoryEntry)
		{
            lock (m_oLockObject)
            {
                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    using (SqlCommand oCom = new SqlCommand("UpdateQuoteVerificationStatus", conn, trans))
                    {
                        oCom.CommandTimeout = CommandTimeOut;
                        oCom.CommandType = CommandType.StoredProcedure;

                        CreateParams(oCom, "@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                        CreateParams(oCom, "@VerificationStatus", SqlDbType.TinyInt, System.Convert.ToByte(Status));
                        CreateParams(oCom, "@VerificationStatusUserID", SqlDbType.UniqueIdentifier, UserID);

                        oCom.ExecuteNonQuery();
                    }
                    SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "UpdateQuoteVerificationStatus");

                });
            }

			if (AddHistoryEntry)
			{
				HistoryEntry oEntry = new HistoryEntry();
				oEntry.ID = System.Guid.NewGuid();
				oEntry.QuoteID = QuoteID;
				oEntry.HistoryAction = HistoryAction.QuickHistory;
				// Status.ToString() gives the member name, or the plain number when the value
				// matches no member.
				oEntry.Note = "Quote verification status changed to: " + Status.ToString();
				_historyService.SaveQuoteHistory(oEntry, this.UserID, this.MachineID, System.DateTime.MinValue);
			}
		}

		public override QuoteVerificationStatuses GetQuoteVerificationStatus(Guid QuoteID)
		{
			QuoteVerificationStatuses value;

            lock (m_oLockObject)
            {
                // The scalar is returned as text and parsed after the delegate returns, still
                // under the lock. Enum.Parse accepts either a member name or a number written as
                // text, so "2" gives the member with value 2, and any other text throws an
                // ArgumentException.
                value = (QuoteVerificationStatuses)Enum.Parse(typeof(QuoteVerificationStatuses), m_oRetry.ExecuteWithRetry<string>((conn) =>
                {
                    SQLSprocBuilder spBuilder = new SQLSprocBuilder("GetQuoteVerificationStatus");
                    spBuilder.Add("@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                    SqlCommand cmd = spBuilder.GetSQLCommand(conn);
                    // The timeout here is a fixed 90 seconds rather than CommandTimeOut.
                    cmd.CommandTimeout = 90;
                    object status = cmd.ExecuteScalar();

                    string verificationStatus;
                    // A null or DBNull scalar falls back to None.
                    if (status != null && status != System.DBNull.Value)
                    {
                        verificationStatus = status.ToString();
                    }
                    else
                    {
                        verificationStatus = QuoteVerificationStatuses.None.ToString();
                    }

                    return verificationStatus;
                }));
            }

			return value;
		}

		/// <summary>
		/// Delegates to RemoteDataAccessSQLStatic.GetQuoteStatus, passing the retried connection
		/// and this instance's CommandTimeOut, under the lock.
		/// </summary>
		public override QuoteStatus GetQuoteStatus(System.Guid QuoteID)
		{
			QuoteStatus value;

            lock (m_oLockObject)
            {
                value = m_oRetry.ExecuteWithRetry<QuoteStatus>((conn) =>
                {
                    return RemoteDataAccessSQLStatic.GetQuoteStatus(conn, CommandTimeOut, QuoteID);
                });
            }

			return value;
		}


        /// <summary>
        /// Uses m_oRetryNoEnlist instead of m_oRetry, and forwards its connection and transaction
        /// to the overload below.
        /// </summary>
        public override string GetClientName(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetryNoEnlist.ExecuteWithRetry<string>((conn, trans) =>
                {
                    return GetClientName(ClientID, conn, trans);
                });
            }
        }

        /// <summary>
        /// Works on a connection and transaction supplied by the caller. Guid.Empty returns ""
        /// without querying; otherwise it returns column 0 of the first row from dbo.GetClientName,
        /// or "" when there is no row or the value is NULL.
        /// </summary>
        public override string GetClientName(Guid ClientID, SqlConnection conn, SqlTransaction trans)
		{
			string name = "";

			if (ClientID != System.Guid.Empty )//just making sure no null value is passed
			{
				using(SqlCommand oCommand = new SqlCommand("dbo.GetClientName", conn, trans))
				{
					oCommand.CommandType = CommandType.StoredProcedure;
					oCommand.Parameters.AddWithValue("@ClientID", ClientID);

					using(SqlDataReader oClientReader = oCommand.ExecuteReader())
					{
						if (oClientReader.Read())
						{
							if (!oClientReader.IsDBNull(0))
							{
								name = oClientReader.GetString(0);
							}
						}
					}
				}
			}

			return name;
		}

		/// <summary>
		/// Searches by the given fields, with the billing, sub-account, ship-address and parent
		/// options all off.
		/// </summary>
		public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, SqlSearchList searchFields)
		{
            return MasterGetAllClients(IsManufacturer, filter, searchFields, false, false, false, System.Guid.Empty, false);
		}

        /// <summary>
        /// Retrieves the available active clients from the repository.
        /// Retrieval options are manufacturers only, searching, all clients, billing info or just manufacturers.
        /// parent-child relatonship
        /// </summary>
        /// <param name="searchFields">Specify which fields to search by</param>
        /// <param name="Filter">Specify which clients(all or inactive only) to retrieve </param>
        /// <param name="CheckForSubAccounts">get subaccounts sql</param>
        /// <returns>returns a dataset with all clients</returns>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        {
            // Passing true for doBilling requests billing info and group name, and
            // SearchShipAddresses is sent as @GetSetShipAddressDefaults.
            return MasterGetAllClients(IsManufacturer, Filter, searchFields, true, CheckForSubAccounts, SearchShipAddresses, System.Guid.Empty, false);
        }

        /// <summary>
        /// Retrieves the available active clients from the repository.
        /// Retrieval options are manufacturers only, searching, all clients, billing info,get subaccounts sql or just manufacturers.
        /// parent-child relatonship
        /// </summary>
        /// <param name="searchFields">Specify which fields to search by</param>
        /// <param name="Filter">Specify which clients(all or inactive only) to retrieve </param>
        /// <param name="CheckForSubAccounts">get subaccounts sql</param>
        /// <returns>returns a dataset with all clients</returns>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        {
            // Requests billing info and group name without ship-address defaults.
            // CheckForSubAccounts controls only @GetSubaccountInfo, since the group name is
            // already on through doBilling.
            return MasterGetAllClients(IsManufacturer, Filter, searchFields, true, CheckForSubAccounts, false, System.Guid.Empty, false);
        }

        /// <summary>
        /// Delegates to GetAllActiveReportsByStoredProcedure with the conformance-test procedure
        /// name.
        /// </summary>
        public override ActiveReportList GetAllConformanceTestActiveReports()
        {
            return GetAllActiveReportsByStoredProcedure("GetAllConformanceTestActiveReports");
        }

        /// <summary>
        /// Doubles single quotes and turns * into %, so "O'Br*" becomes "O''Br%"; null comes back
        /// as null. The result is still bound as a parameter value, so the doubled quotes and %
        /// reach the procedure as literal text.
        /// </summary>
        private string SearchString(string input)
        {
            string output = input;

            if (input != null)
            {
                output = input.Replace("'", "''");
                output = output.Replace("*", "%");
            }

            return output;
        }

        /// <summary>
        /// This functions retrieves clients from the repository.
        /// </summary>
        /// <param name="IsManufacturer">flag to only retrieve clients flagged as manufacturers</param>
        /// <param name="filter">Specify which clients(all or inactive only) to retrieve</param>
        /// <returns>Returns a DataSet of clients</returns>   
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter)
        {
            return MasterGetAllClients(IsManufacturer, filter, null, false, false, false, System.Guid.Empty, false);
        }

        /// <summary>
        /// Retrieves the available active clients from the repository.
        /// Retrieval options are manufacturers only, searching, all clients, billing info or just manufacturers.
        /// parent-child relatonship
        /// </summary>
        /// <param name="Filter">Specify which clients(all or inactive only) to retrieve </param>
        /// <param name="CheckForSubAccounts">get subaccounts sql</param>
        /// <returns>returns a dataset with all clients</returns>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, bool CheckForSubAccounts)
        {
            return MasterGetAllClients(IsManufacturer, Filter, null, true, CheckForSubAccounts, false, System.Guid.Empty, false);
        }

        /// <summary>
        /// Limits the result to ParentClientID's clients and includes the parent itself, because
        /// excludeParent is false.
        /// </summary>
        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID)
        {
            return MasterGetAllClients(IsManufacturer, filter, null, false, false, false, ParentClientID, false);
        }

        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent)
        {
            return MasterGetAllClients(IsManufacturer, filter, searchFields, false, false, false, ParentClientID, ExcludeParent);
        }

        public override DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID, bool ExcludeParent)
        {
            return MasterGetAllClients(IsManufacturer, filter, null, false, false, false, ParentClientID, ExcludeParent);
        }

		public DataSet MasterGetAllClients(bool isManufacturer, ClientFilter filter, SqlSearchList searchFields, bool doBilling, bool checkForSubAccounts, bool searchShipAddresses,
            Guid parentClientID, bool excludeParent)
		{
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<DataSet>((conn) =>
                {
                    DataSet ds = new DataSet("Clients");
                    // The format call turns the template into "dbo.GetAllClients".
                    string query = "dbo.{0}";
                    query = String.Format(query, "GetAllClients");

                    using (SqlCommand oCommand = new SqlCommand(query, conn))
                    {
                        oCommand.CommandType = System.Data.CommandType.StoredProcedure;

                        oCommand.Parameters.AddWithValue("@GetManufacturers", isManufacturer);
                        oCommand.Parameters.AddWithValue("@GetGroupName", (doBilling || checkForSubAccounts));
                        oCommand.Parameters.AddWithValue("@GetBillingInfo", doBilling);
                        oCommand.Parameters.AddWithValue("@GetSubaccountInfo", checkForSubAccounts);
                        // Any filter other than ShowActive includes inactive clients.
                        oCommand.Parameters.AddWithValue("@GetInactiveClients", ClientFilter.ShowActive != filter);
                        oCommand.Parameters.AddWithValue("@GetSetShipAddressDefaults", searchShipAddresses);

                        // With Guid.Empty neither parent parameter is sent and excludeParent is
                        // ignored. With a parent ID and excludeParent false, the same ID is sent
                        // as both @ParentClientID and @GetSelectedParentClientID.
                        if (parentClientID != Guid.Empty)
                        {
                            oCommand.Parameters.AddWithValue("@ParentClientID", parentClientID);
                            if (!excludeParent)
                            {
                                oCommand.Parameters.AddWithValue("@GetSelectedParentClientID", parentClientID); ; //Include parent Client ID
                            }
                        }

                        if (searchFields != null)
                        {
                            foreach (SqlSearch oNVP in searchFields)
                            {
                                // Each search pair becomes a parameter named by its FieldName.
                                // Those names must match the procedure's parameters, and a
                                // duplicate name fails the command.
                                oCommand.Parameters.Add(new SqlParameter(oNVP.FieldName, SearchString(oNVP.Search)));
                            }
                        }

                        using (SqlDataAdapter adapter = new SqlDataAdapter(oCommand))
                        {
                            // Fill adds one table per result set to the DataSet named "Clients",
                            // naming them "Table", "Table1" and so on. A result set with no rows
                            // gives an empty table.
                            adapter.Fill(ds);
                        }
                    }

                    return ds;
                });
            }
		}

		/// <summary>
		/// Runs dbo.ClearClientShippingDefault for the client in a retried transaction. It takes no
		/// lock, and the command keeps the default 30-second timeout instead of CommandTimeOut.
		/// </summary>
		public override void ResetClientShippingDefault(System.Guid ClientID)
		{
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using(SqlCommand oCommand = new SqlCommand("dbo.ClearClientShippingDefault", conn, trans))
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@ClientID", ClientID);

                    oCommand.ExecuteNonQuery();
                }
            });
		}

		/// <summary>
		/// Sends the ship address ID and the flag to dbo.SetClientShippingDefault in a transaction,
		/// with no lock and the default command timeout.
		/// </summary>
		public override void SetClientShippingDefault(System.Guid ID, bool flag)
		{
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using(SqlCommand oCommand = new SqlCommand("dbo.SetClientShippingDefault", conn, trans))
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@ID", ID);
                    oCommand.Parameters.AddWithValue("@Default", flag);

                    oCommand.ExecuteNonQuery();
                }
            });
		}
				
		/// <summary>
		/// Turns each row into a JobSite through FillJobSite. A client with no job sites gives an
		/// empty list, not null.
		/// </summary>
		public override JobSiteList GetJobSitesForClient(System.Guid ClientID)
		{
			return m_oRetry.ExecuteWithRetry<JobSiteList>((conn) =>
            {
                JobSiteList joblist = new JobSiteList();

                using (SqlCommand oCommand = new SqlCommand("dbo.GetJobSitesForClient", conn))
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@ClientID", ClientID);
                    
                    using(SqlDataReader oJobReader = oCommand.ExecuteReader())
                    {
                        while (oJobReader.Read())
                        {
                            JobSite job = FillJobSite(oJobReader);
                            joblist.Add(job);
                        }
                    }
                }

                return joblist;
            });
		}

        /// <summary>
        /// Only the first row is read. When no row matches, the method returns the new, unfilled
        /// JobSite instead of null.
        /// </summary>
        public override JobSite GetJobSite(System.Guid JobSiteID)
        {
            return m_oRetry.ExecuteWithRetry<JobSite>((conn) =>
                {
                    JobSite job = new JobSite();

                    using (SqlCommand oCommand = new SqlCommand("dbo.GetJobSite", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;
                        oCommand.Parameters.AddWithValue("@JobSiteID", JobSiteID);

                        using (SqlDataReader oJobReader = oCommand.ExecuteReader())
                        {
                            if (oJobReader.Read())
                            {
                                job = FillJobSite(oJobReader);
                            }
                        }
                    }                    

                    return job;
                });
        }

		/// <summary>
		/// This functions retrieves clients from the repository.
		/// </summary>
		/// <param name="IsManufacturer">flag to only retrieve clients flagged as manufacturers</param>
		/// <returns>Returns a DataSet of clients</returns>
		public override DataSet GetAllClients(bool IsManufacturer)
		{
            // A filter value of 0 is whatever ClientFilter member has value 0, and it is compared
            // against ShowActive.
            return MasterGetAllClients(IsManufacturer, 0, null, false, false, false, System.Guid.Empty, false);
		}
    }
}
