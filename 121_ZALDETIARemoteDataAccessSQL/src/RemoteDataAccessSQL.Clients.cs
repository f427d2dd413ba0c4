/*
 * Provides the client-side data operations of the SQL data-access class: clearing order holds and
 * update flags on quotes, taking and releasing per-client locks, copying a client with its related
 * rows, and hard-deleting a client. Each operation runs its SQL through the delegate-based helper
 * in m_oRetry, which supplies the connection and, for most calls, a transaction. The copy and
 * delete paths share a few helpers. The grouping helper adds a client to every grouping that holds
 * the source client, or removes the deleted client from them. A new grouping version and a
 * change-log entry are saved each time. The copy and delete entry points first set gUserID, which
 * that grouping helper reads for the change log.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading.Tasks;
using Task = System.Threading.Tasks.Task;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL
    {
        #region public methods

        /// <summary>
        /// Clears the order hold on a quote in one of two ways, chosen by UseOrderHoldQueue. Both
        /// ways record UserID as OrderBy and null IntegrationStatus.
        /// </summary>
        public override void ClearOrderHoldForOrder(System.Guid QuoteID, System.Guid UserID, bool UseOrderHoldQueue)
        {
            // The SQL text is chosen inside the delegate, so every run of the delegate builds the
            // same command from the same inputs.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string Sql;

                // In queue mode the hold lives as rows in AutomaticHoldsProcessed, so those rows
                // are deleted for the quote. HoldOrderUntilDate on the quote is left as it is.
                if (UseOrderHoldQueue)
                {
                    Sql = "DELETE FROM AutomaticHoldsProcessed WHERE QuoteID = @QuoteID; UPDATE Quotes SET OrderBy = @UserID, IntegrationStatus = null WHERE QuoteID = @QuoteID;";
                }
                else
                {
                    // Outside queue mode the hold is the HoldOrderUntilDate column on the quote,
                    // so it is set to null. AutomaticHoldsProcessed is not touched.
                    Sql = "UPDATE Quotes SET HoldOrderUntilDate = null, OrderBy = @UserID, IntegrationStatus = null WHERE QuoteID = @QuoteID;";
                }

                // Both statements use @QuoteID and @UserID, so both parameters are always bound
                // whichever branch was taken.
                using (SqlCommand cmd = CreateCommand(conn, Sql, CommandType.Text, trans))
                {
                    cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = QuoteID;
                    cmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Nulls UpdatePK on every line item of one quote. A quote with no line items changes
        /// nothing and raises no error.
        /// </summary>
        public override void ClearUpdatePKFlag(System.Guid QuoteID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Line items link to the quote only through LineItemMaster, so the UPDATE joins
                // LineItems to LineItemMaster to Quotes. The filter is on Quotes.QuoteID.
                string Sql = " UPDATE LineItems SET UpdatePK = NULL FROM dbo.LineItems INNER JOIN dbo.LineItemMaster ON LineItems.LineItemMasterID = LineItemMaster.LineItemMasterID INNER JOIN dbo.Quotes ON LineItemMaster.QuoteID = Quotes.QuoteID WHERE Quotes.QuoteID = @QuoteID ";

                using (SqlCommand cmd = CreateCommand(conn, Sql, CommandType.Text, trans))
                {
                    cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = QuoteID;
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Overwrites the quote's Locked value with the fixed GUID literal in the statement,
        /// whoever held it before. LockedTime is stamped with the database server's GETDATE(), not
        /// the caller's clock.
        /// </summary>
        public override void TransitionUserQuoteLockToServerProcessingLock(System.Guid QuoteID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string Sql = "UPDATE Quotes SET Locked = '00000000-0000-0000-0000-000000000000', LockedTime = GETDATE() WHERE QuoteID = @QuoteID";

                using (SqlCommand cmd = CreateCommand(conn, Sql, CommandType.Text, trans))
                {
                    cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = QuoteID;
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Succeeds only when this call itself created the lock row for userID, so a lock the same
        /// user already held is reported as false.
        /// </summary>
        public override bool GetClientLockExclusive(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            return GetClientLockPrivate(clientID, userID, true, out lockedByUserName, out lockedTime);
        }

        /// <summary>
        /// Succeeds when userID owns the lock row, whether it was created now or was already there.
        /// </summary>
        public override bool GetClientLock(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            return GetClientLockPrivate(clientID, userID, false, out lockedByUserName, out lockedTime);
        }

        /// <summary>
        /// Ensures a ClientLocks row exists for the client and reads back who owns it. It returns
        /// true when the owner is userID, and for an exclusive request only when the stored time
        /// equals the server time read in this call.
        /// </summary>
        private bool GetClientLockPrivate(Guid clientID, Guid userID, bool exclusiveLock, out string lockedByUserName, out DateTime lockedTime)
        {
            // Out parameters cannot be used inside a lambda, so the results are gathered in these
            // locals and copied to the out parameters after the retry call returns.
            string lockedByUserNametemp = string.Empty, sqlSp;
            DateTime lockedTimetemp = DateTime.MinValue;

            // The temps are reset at the start of the delegate so that, if the helper runs it more
            // than once, no value from an earlier run leaks into the result.
            bool retVal = m_oRetry.ExecuteWithRetry<bool>((conn, trans) => {
                            lockedByUserNametemp = string.Empty;
                            lockedTimetemp = DateTime.MinValue;
                            Guid lockedUserId = Guid.Empty;
                            // The server time is read first and sent as @LockedTime. A newly
                            // inserted row then carries exactly this value, which is what the
                            // exclusive check compares against.
                            DateTime currentTime = GetServerTime(conn, trans);

                            // The INSERT runs only when the client has no lock row. The SELECT
                            // then always reads the current row, so an existing lock by another
                            // user is reported rather than replaced. The owner's name comes from
                            // Users through an INNER JOIN.
                            sqlSp = @"IF NOT EXISTS (SELECT ClientID FROM ClientLocks WHERE ClientID = @ClientID)
                BEGIN
                                   INSERT INTO ClientLocks 
                                   (ClientID, UserID, LockedTime)
                                   VALUES
                                   (@ClientID, @UserID, @LockedTime)
                END                
                                SELECT @LockedUserName = U.UserName, @LockedUserID = Cl.UserID, @LockedTime = CL.LockedTime
                                FROM ClientLocks CL
                                INNER JOIN Users U ON U.UserId = CL.UserID
                                WHERE ClientID = @ClientID";

                            using (SqlCommand Cmd = CreateCommand(conn, sqlSp, CommandType.Text, trans))
                            {
                                Cmd.Parameters.AddWithValue("ClientID", clientID);
                                Cmd.Parameters.AddWithValue("UserID", userID);

                                // The size of 50 limits how much of the user name comes back
                                // through this output parameter.
                                SqlParameter lockedUserNameParam = new SqlParameter("LockedUserName", DbType.AnsiString);
                                lockedUserNameParam.Direction = ParameterDirection.Output;
                                lockedUserNameParam.Value = string.Empty;
                                lockedUserNameParam.Size = 50;

                                Cmd.Parameters.Add(lockedUserNameParam);

                                SqlParameter lockedUserIdParam = new SqlParameter("LockedUserID", DbType.Guid);
                                lockedUserIdParam.Direction = ParameterDirection.Output;
                                lockedUserIdParam.Value = userID;
                                Cmd.Parameters.Add(lockedUserIdParam);

                                // If the row already existed, the SELECT overwrites @LockedTime
                                // with the stored lock time. If this call inserted it, the value
                                // stays equal to currentTime.
                                SqlParameter lockedTimeParam = new SqlParameter("LockedTime", DbType.DateTime2);
                                lockedTimeParam.Direction = ParameterDirection.InputOutput; //DB Query can also update currentDate field
                                lockedTimeParam.Value = currentTime;

                                Cmd.Parameters.Add(lockedTimeParam);

                                // One ExecuteNonQuery runs both the conditional insert and the
                                // select. The results come back only through the output
                                // parameters.
                                Cmd.ExecuteNonQuery();

                                // Each output is checked for null and DBNull. A missing value
                                // falls back to empty string, Guid.Empty or DateTime.MinValue
                                // instead of failing the cast.
                                if (lockedUserNameParam.Value != null && lockedUserNameParam.Value != System.DBNull.Value)
                                {
                                    lockedByUserNametemp = (string)lockedUserNameParam.Value;
                                }
                                else
                                {
                                    lockedByUserNametemp = string.Empty;
                                }

                                if (lockedUserIdParam.Value != null && lockedUserIdParam.Value != System.DBNull.Value)
                                {
                                    lockedUserId = (Guid)lockedUserIdParam.Value;
                                }
                                else
                                {
                                    lockedUserId = Guid.Empty;
                                }

                                if (lockedTimeParam.Value != null && lockedTimeParam.Value != System.DBNull.Value)
                                {
                                    lockedTimetemp = (DateTime)lockedTimeParam.Value;
                                }
                                else
                                {
                                    lockedTimetemp = DateTime.MinValue;
                                }

                            }

                            // Example: user A asks at 10:00:00 and no row exists, so a row is
                            // inserted with time 10:00:00 and both modes return true. At 10:05:00
                            // the row still reads A and 10:00:00, so the shared check returns true
                            // and the exclusive check returns false. For user B both return false,
                            // and the out values name A and 10:00:00.
                            return (lockedUserId == userID && (!exclusiveLock || (currentTime == lockedTimetemp)));
                        });

            // The out parameters receive the values from the last run of the delegate, including
            // the current owner's name and time when the lock was refused.
            lockedByUserName = lockedByUserNametemp;
            lockedTime = lockedTimetemp;

            return retVal;
        }

        /// <summary>
        /// Removes the lock only if UserID owns it. It returns true when a row was deleted, and
        /// false when there was no lock or another user holds it.
        /// </summary>
        public override bool ReleaseClientLock(System.Guid ClientID, System.Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
            {
                bool retval = false;
                // Matching on both ClientID and UserID keeps one user from releasing another
                // user's lock.
                string sqlSp = @"DELETE 
                                FROM ClientLocks
                                WHERE ClientID = @ClientID AND
                                UserID = @UserID";
                using (SqlCommand Cmd = CreateCommand(conn, sqlSp, CommandType.Text, trans))
                {
                    Cmd.Parameters.AddWithValue("ClientID", ClientID);
                    Cmd.Parameters.AddWithValue("UserID", UserID);
                    // ExecuteNonQuery returns the affected row count, so any count above zero
                    // means this user's lock row existed and is now gone.
                    if (Cmd.ExecuteNonQuery() > 0)
                    {
                        retval = true;
                    }
                    else
                    {
                        retval = false;
                    }
                }
                return retval;
            });

        }

        /// <summary>
        /// Read-only check that UserID currently holds the lock on ClientID. Nothing is inserted,
        /// so a missing lock simply gives false.
        /// </summary>
        public override bool CheckClientLock(System.Guid ClientID, System.Guid UserID)
        {
            // This overload of the helper passes only a connection, and the command is created
            // with a null transaction.
            return m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                string sqlSp;
                bool retVal;

                sqlSp = @"SELECT ClientID FROM ClientLocks WHERE UserID = @UserID and ClientID = @ClientID";

                using (SqlCommand Cmd = CreateCommand(conn, sqlSp, CommandType.Text, null))
                {
                    Cmd.Parameters.AddWithValue("ClientID", ClientID);
                    Cmd.Parameters.AddWithValue("UserID", UserID);

                    using (SqlDataReader reader = Cmd.ExecuteReader())
                    {
                        // Read() is true when at least one matching row exists. No column value is
                        // used.
                        retVal = reader.Read();
                    }
                }

                return retVal;
            });
        }

        /// <summary>
        /// Copies one client into a new client ID inside a single retried transaction. The Clients
        /// row goes first, then each related table in list order. Any exception is caught and
        /// returned as a failed result carrying the exception message, not thrown.
        /// </summary>
        public async Task<CopyClientResult> CopyClientAsync(CopyClientOptions copyOptions, Guid userId)
        {
            CopyClientResult copyResult;
            // Every name here must be handled by GetCopyClientTableTaskAsync: either it is
            // ClientsToClientGroupings or it has a case in GetCopyClientTableCommmandText. Any
            // other name throws NotSupportedException, which becomes a failed result.
            List<string> multiCopyTables = new List<string>()
            {
                "ClientDisclaimers",
                "ClientDiscountEffectiveDates",
                "ClientNotes",
                "ClientPreferences",
                "ClientsToBrands",
                "ClientsToClients",
                "ClientsToClientGroupings",
                "ClientsToCustomerListPriceCodes",
                "ClientsToDiscountCodes",
                "ClientsToPayTerms",
                "ClientsToPriceBooks",
                "ClientsToReports",
                "ClientsToSalesRep",
                "ClientsToWarranties",
                "Discounts2Clients"
            };

            // The catch wraps the whole retried call, so it sees only the exception that finally
            // escapes the retry helper.
            try
            {
            return await m_oRetry.ExecuteWithRetryAsync<CopyClientResult>(async (conn, trans) =>
            {
                // gUserID is set before any grouping work, because
                // ProcessClientGroupingTablesForCopyOrDeleteAsync writes it into each change log.
                gUserID = userId;

                #region Copy Clients

                // The Clients row is inserted before the related tables are copied, since every
                // related copy writes rows keyed by NewClientID.
                await CopyClientsTableAsync(conn, trans, copyOptions);

                // The success result is built here but only returned after every table copy
                // finishes. A later exception is turned into a failed result by the outer catch
                // instead.
                copyResult = new CopyClientResult(copyOptions, true);

                #endregion

                #region Copy Other Tables

                // ClientsToClientGroupings has no plain copy statement and goes through
                // grouping versioning instead. A single connection and transaction cannot safely
                // run more than one command at once, so the table copies are awaited one by one
                // whether or not MARS is on.
                foreach (string tableName in multiCopyTables)
                {
                    await GetCopyClientTableTaskAsync(conn, trans, copyOptions.CopyClientID, copyOptions.NewClientID, tableName);
                }

                #endregion

                return copyResult;
            });
            }
            catch (Exception ex)
            {
                // Only the exception message is kept; the exception object itself is not returned
                // to the caller.
                return new CopyClientResult(copyOptions, ex.Message);
            }
        }

        /// <summary>
        /// Copies one Clients row from CopyClientID to NewClientID with a single INSERT ... SELECT
        /// over a fixed column list. Optional field replacements swap a copied column for a
        /// supplied value.
        /// </summary>
        private async Task CopyClientsTableAsync(SqlConnection conn, SqlTransaction trans, CopyClientOptions copyOptions)
        {
            // Only these columns are copied. Any Clients column not listed, other than ClientID
            // and LastUpdate, is left to its database default in the new row.
            List<string> columnsToCopy = new List<string>()
            {
                "Status",
                "OrderAckType",
                "InvoiceMethod",
                "ClientName",
                "IntegrationID",
                "BillName",
                "BillCounty",
                "BillTo",
                "BillAddress1",
                "BillAddress2",
                "BillAddress3",
                "BillCity",
                "BillState",
                "BillZip",
                "BillCountry",
                "BillPhone",
                "BillMobilePhone",
                "BillFax",
                "ExtraData",
                "ExtraField1",
                "ExtraField2",
                "ExtraField3",
                "ExtraField4",
                "ExtraField5",
                "ExtraField6",
                "ExtraField7",
                "ExtraField8",
                "ExtraField9",
                "ExtraField10",
                "ExtraField11",
                "ExtraField12",
                "ExtraField13",
                "ExtraField14",
                "ExtraField15",
                "ExtraField16",
                "ExtraField17",
                "ExtraField18",
                "ExtraField19",
                "ExtraField20",
                "ExtraField21",
                "ExtraField22",
                "ExtraField23",
                "ExtraField24",
                "ExtraField25",
                "MinMarkupPct",
                "MaxMarkupPct",
                "MinMarkupAmt",
                "MaxMarkupAmt",
                "Tax1",
                "Tax2",
                "clientSecurityXML",
                "Comment",
                "ClientTerms",
                "CreditHold",
                "NeedsAttention",
                "AutomaticOrderHold",
                "AutomaticOrderHoldDuration",
                "UsedForTesting",
                "PrepayStatus",
                "CreditLimit",
                "HasCreditLimit",
                "ProductionPriority",
                "MarkupType",
                "Email",
                "UseShipToFax",
                "ClientTaxCodeID",
                "CustomUpcharge",
                "RequireQuoteVerification",
                "ContractAdjustments",
                "PORequired",
                "Installation",
                "ReleaseScreensOption",
                "CurrencyID",
                "DealerClientType",
                "UseCustomerListPriceCodes",
                "QuoteClientMarkupSetupChargePct",
                "SalesTerritoryID",
                "CreditCardType",
                "CreditCardNumberEnc",
                "CreditCardExpirationDate",
                "CreditCardNameOnCard",
                "CreditCardStreetAddress",
                "CreditCardZipCode",
                "IntegrationGroup",
                "DefaultSalesRep",
                "RequiresRetention",
                "DefaultRetentionPct",
                "DefaultHeldItemDeliveryMethod",
                "RetentionBillDateTimespan",
                "InvoiceEDIAssembly",
                "InvoiceEDIClass",
                "InvoiceEDIPath",
                "OrderAckEDIAssembly",
                "OrderAckEDIClass",
                "OrderAckEDIDirectory",
                "OrderIntegrationAssembly",
                "OrderIntegrationClass",
                "OrderIntegrationCaption",
                "TwoStep",
                "AutoInvoice",
                "AutoSendInvoice",
                "AllowTwoStepCompanyDiscounts",
                "EnableAutoGenerateSentQuoteXMLFile",
                "AutoAddNewBrands"
            };

            // The INSERT column list keeps the real names, while this parallel list for the SELECT
            // can have entries swapped for parameters. Position i in both lists refers to the same
            // column.
            List<string> columnValuesToCopy = new List<string>(columnsToCopy);
            Dictionary<string, object> addedSQLParameters = new Dictionary<string, object>();

            if (copyOptions.FieldReplacements?.Count > 0)
            {
                foreach (CopyClientFieldReplacement replacement in copyOptions.FieldReplacements)
                {
                    // Matching ignores case, and a replacement for a column not in the list is
                    // silently skipped. After a swap the entry reads "@Name", so a second
                    // replacement for the same column finds nothing and the first one wins.
                    int index = columnValuesToCopy.FindIndex(c => c.Equals(replacement.ColumnName, StringComparison.OrdinalIgnoreCase));
                    if (index >= 0)
                    {
                        // Example: ColumnName "clientname" with value "X" matches "ClientName".
                        // The SELECT list gets "@clientname" at that position, the INSERT list
                        // still names ClientName, and "@clientname" is bound to "X".
                        string parameterName = "@" + replacement.ColumnName;
                        addedSQLParameters.Add(parameterName, replacement.ColumnValue);
                        columnValuesToCopy[index] = parameterName;
                    }
                }
            }

            // The new row takes @NewClientID as its key and GETDATE() as LastUpdate. If no row has
            // @CopyClientID, the SELECT yields nothing, so no row is inserted and no error is
            // raised here.
            string insertClientCommandText =
                $@"INSERT INTO Clients (ClientID, {string.Join(", ", columnsToCopy)}, LastUpdate)
                                SELECT @NewClientID, {string.Join(", ", columnValuesToCopy)}, GETDATE() FROM Clients where ClientID = @CopyClientID";


            using (SqlCommand copyClientCmd = new SqlCommand(insertClientCommandText, conn, trans))
            {
                copyClientCmd.Parameters.AddWithValue("@CopyClientID", copyOptions.CopyClientID);
                copyClientCmd.Parameters.AddWithValue("@NewClientID", copyOptions.NewClientID);
                if (addedSQLParameters.Count > 0)
                {
                    foreach (var param in addedSQLParameters)
                    {
                        copyClientCmd.Parameters.AddWithValue(param.Key, param.Value);
                    }
                }
                await copyClientCmd.ExecuteNonQueryAsync();
            }
        }

        /// <summary>
        /// Finds every grouping that contains clientID and gives each one a new version. On copy
        /// (newClientID set) the new client is added; on delete the client is removed. The affected
        /// users and clients are then stamped as updated.
        /// </summary>
        private async Task ProcessAllClientGroupingsForCopyOrDeleteAsync(SqlConnection conn, SqlTransaction trans, Guid clientID, Guid? newClientID = null)
        {
            ClientGroupingList groupings = new ClientGroupingList();

            // Groupings are read for clientID, the source client on copy and the deleted client on
            // delete. Only groupings that contain it are changed.
            RemoteDataAccessSQLStatic.GetClientGroupingsForClient(conn, clientID, groupings, trans);

            if (groupings?.Count > 0)
            {
                foreach (var cg in groupings)
                {
                    // Each grouping is reloaded in full with GetClientGrouping so its complete
                    // client list can be rewritten. The processing call returns void and runs
                    // synchronously.
                    ProcessClientGroupingTablesForCopyOrDeleteAsync(conn, trans, GetClientGrouping(cg.ClientGroupingID, false, true, conn, trans), clientID, newClientID);
                }

                // The timestamp update runs once, after all groupings are processed, and only when
                // at least one grouping was found, so its IN list is never empty.
                await UpdateUserLastUpdatedForClientGroupingsAsync(groupings.Select(g => g.ClientGroupingID).ToList(), conn, trans);
            }
        }

        /// <summary>
        /// Saves one grouping change as a new version. The membership is rewritten with the client
        /// added or removed, and a change-log entry describing that step is saved.
        /// </summary>
        private void ProcessClientGroupingTablesForCopyOrDeleteAsync(SqlConnection conn, SqlTransaction trans, ClientGroupingForAdmin clientGrouping, Guid clientID, Guid? newClientID = null)
        {
            // The version is created first, because the membership write and the change log both
            // refer to newVersion.
            int newVersion = AddNewClientGroupVersion(clientGrouping.ClientGroupingID, conn, trans);

            // A non-null newClientID means a copy. A null one means the client is being deleted
            // from the grouping.
            if (newClientID != null)
            {
                clientGrouping.ClientIDs.Add(newClientID.Value);
            }
            else
            {
                clientGrouping.ClientIDs.Remove(clientID);
            }

            // The whole client list is written under the new version, not just the one client that
            // changed.
            AddClientToCustomGroup(clientGrouping.ClientIDs.ToList(), clientGrouping.ClientGroupingID, newVersion, conn, trans);

            ClientGroupingChangeLog changeLog = new ClientGroupingChangeLog();

            if (newClientID != null)
            {
                changeLog.AddedStores = new ClientGroupingChangeStoreDetailsList();
                changeLog.AddedStores.Add(new ClientGroupingChangeStoreDetails { StoreID = newClientID.Value });
                changeLog.ClientGroupChangeActionType |= ClientGroupingChangeActionType.StoreAdded;
            }
            else
            {
                changeLog.DeletedStores = new ClientGroupingChangeStoreDetailsList();
                changeLog.DeletedStores.Add(new ClientGroupingChangeStoreDetails { StoreID = clientID });
                changeLog.ClientGroupChangeActionType |= ClientGroupingChangeActionType.StoreDeleted;
            }

            // The previous version is taken as one less than the new one. For example, a new
            // version of 5 is logged as old "4" and new "5".
            changeLog.OldVersion = (newVersion - 1).ToString();
            changeLog.NewVersion = newVersion.ToString();
            changeLog.ClientGroupChangeActionType |= ClientGroupingChangeActionType.GroupUpdated;
            // gUserID must already have been set by the caller's entry point, or the log records
            // whatever value was left in the field.
            changeLog.User = new ClientGroupingChangeUserDetails { UserID = gUserID };

            // The log is written on the same connection and transaction, so it commits or rolls
            // back together with the version change.
            SaveClientGroupingChangeLog(changeLog, ChangeActionBy.None, conn, trans);
        }


        /// <summary>
        /// Sets Users.LastUpdated for users linked to any client in the given groupings, and sets
        /// the external client search timestamp on those clients. Both updates run in one command.
        /// </summary>
        private async Task UpdateUserLastUpdatedForClientGroupingsAsync(List<Guid> clientGroupingIDs, SqlConnection conn, SqlTransaction trans)
        {
            // One parameter per ID. For three IDs the list reads " (@ClientGroupingID0,
            // @ClientGroupingID1, @ClientGroupingID2)", and the same text is used in both
            // statements.
            List<string> parameterNames = clientGroupingIDs.Select((c, index) => "@ClientGroupingID" + index).ToList();
            string clientGroupIDs = $@" ({string.Join(", ", parameterNames)})";

            string commandText = $@"UPDATE Users
                                    SET LastUpdated = GetDate()
                                    WHERE UserID IN (
		                                    SELECT UsersToClients.UserID
		                                    FROM UsersToClients
		                                    WHERE UsersToClients.ClientID IN (
				                                    SELECT ctcg.ClientID
				                                    FROM ClientsToClientGroupings ctcg
				                                    WHERE ctcg.ClientGroupingID IN {clientGroupIDs}));

                                    UPDATE Clients
                                    SET FENMEROExternalClientSearchUpdate = GetDate()
                                    WHERE ClientID IN (
		                                    SELECT ctcg.ClientID
		                                    FROM ClientsToClientGroupings ctcg
		                                    WHERE ctcg.ClientGroupingID IN {clientGroupIDs}
		                                    )";

            // The parameters are bound in the same order as the names were built, so index i
            // carries clientGroupingIDs[i].
            using (SqlCommand oCmd = new SqlCommand(commandText, conn, trans))
            {
                for (int index = 0; index < clientGroupingIDs.Count; index++)
                {
                    oCmd.Parameters.AddWithValue(parameterNames[index], clientGroupingIDs[index]);
                }

                await oCmd.ExecuteNonQueryAsync();
            }
        }

        private string GetCopyClientTableCommmandText(string tableName)
        {
            string addableColumns;

            switch (tableName)
            {
                case "ClientDisclaimers":
                    addableColumns = "Title, IsDefault, Disclaimer";

                    return $@"  INSERT INTO ClientDisclaimers (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientDisclaimers WHERE ClientID = @CopyClientID";
                case "ClientDiscountEffectiveDates":
                    addableColumns = "DiscountID, StartDate, EndDate, Value, PresetDiscountID";

                    return $@"  INSERT INTO ClientDiscountEffectiveDates (ClientID, {addableColumns}, LastUpdated)
                                SELECT @NewClientID, {addableColumns}, GETDATE() FROM ClientDiscountEffectiveDates WHERE ClientID = @CopyClientID";
                case "ClientNotes":
                    addableColumns = "Note, NoteType, EntryDate, ExtraField1";

                    // ClientNotes rows get a fresh NEWID() as their ID, so the copies do not reuse
                    // the source notes' keys.
                    return $@"  INSERT INTO ClientNotes (ID, ClientID, {addableColumns})
                                SELECT NEWID(), @NewClientID, {addableColumns} FROM ClientNotes WHERE ClientID = @CopyClientID";
                case "ClientPreferences":
                    addableColumns = "PreferencesXmlComp, MarginAmt, MarginPct, CPCMarkupAmt, CPCMarkupPct, Tax1, Tax2, FreightAmt, FreightPct, FreightTaxable, LaborAmt, LaborPct, LaborTaxable, Disclaimer";

                    return $@"  INSERT INTO ClientPreferences (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientPreferences WHERE ClientID = @CopyClientID";
                case "ClientsToBrands":
                    addableColumns = "BrandID";

                    return $@"  INSERT INTO ClientsToBrands (ClientID, {addableColumns})
                        SELECT @NewClientID, {addableColumns} FROM ClientsToBrands WHERE ClientID = @CopyClientID";
                case "ClientsToClients":
                    addableColumns = "ClientID";

                    // In ClientsToClients the copied client is the child. The new client takes
                    // over ChildClientID while the parent in ClientID is kept, so it joins the
                    // same parents.
                    return $@"  INSERT INTO ClientsToClients (ChildClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToClients WHERE ChildClientID = @CopyClientID";
                case "ClientsToCustomerListPriceCodes":
                    addableColumns = "DiscountCodeID, Percentage";

                    return $@"  INSERT INTO ClientsToCustomerListPriceCodes (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToCustomerListPriceCodes WHERE ClientID = @CopyClientID";
                case "ClientsToDiscountCodes":
                    addableColumns = "DiscountCodeID, Percentage";

                    return $@"  INSERT INTO ClientsToDiscountCodes (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToDiscountCodes WHERE ClientID = @CopyClientID";
                case "ClientsToPayTerms":
                    addableColumns = "PayTermsID, ExtraField1";

                    return $@"  INSERT INTO ClientsToPayTerms (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToPayTerms WHERE ClientID = @CopyClientID";
                case "ClientsToPriceBooks":
                    addableColumns = "PriceBookID, IsDefault";

                    return $@"  INSERT INTO ClientsToPriceBooks (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToPriceBooks WHERE ClientID = @CopyClientID";
                case "ClientsToReports":
                    addableColumns = "ReportID";

                    return $@"  INSERT INTO ClientsToReports (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToReports WHERE ClientID = @CopyClientID";
                case "ClientsToSalesRep":
                    addableColumns = "SalesRepID";

                    return $@"  INSERT INTO ClientsToSalesRep (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToSalesRep WHERE ClientID = @CopyClientID";
                case "ClientsToWarranties":
                    addableColumns = "WarrantyID";

                    return $@"  INSERT INTO ClientsToWarranties (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM ClientsToWarranties WHERE ClientID = @CopyClientID";
                case "Discounts2Clients":
                    addableColumns = "DiscountID, DiscountPercent, Token";

                    return $@"  INSERT INTO Discounts2Clients (ClientID, {addableColumns})
                                SELECT @NewClientID, {addableColumns} FROM Discounts2Clients WHERE ClientID = @CopyClientID";
                // Any table without a case lands here, including ClientsToClientGroupings, which
                // is why GetCopyClientTableTaskAsync sends that table elsewhere before this is
                // reached.
                default:
                    throw new NotSupportedException($"Copying logic for {tableName} has not been implemented.");
            }
        }

        /// <summary>
        /// Routes one table copy. Groupings go through the versioned grouping path and every other
        /// table through a plain INSERT ... SELECT.
        /// </summary>
        private async Task GetCopyClientTableTaskAsync(SqlConnection conn, SqlTransaction trans, Guid copyClientID, Guid newClientID, string tableName)
        {
            if (tableName == "ClientsToClientGroupings")
            {
                await ProcessAllClientGroupingsForCopyOrDeleteAsync(conn, trans, copyClientID, newClientID);
            }
            else
            {
                await CopyClientAssociationTableAsync(conn, trans, copyClientID, newClientID, tableName);
            }
        }

        /// <summary>
        /// Runs the generated copy statement for one table. Both client IDs are bound, and zero
        /// matching source rows is not an error.
        /// </summary>
        private async Task CopyClientAssociationTableAsync(SqlConnection conn, SqlTransaction trans, Guid copyClientID, Guid newClientID, string tableName)
        {
            using (SqlCommand copyCmd = new SqlCommand(GetCopyClientTableCommmandText(tableName), conn, trans))
            {
                copyCmd.Parameters.AddWithValue("@CopyClientID", copyClientID);
                copyCmd.Parameters.AddWithValue("@NewClientID", newClientID);

                await copyCmd.ExecuteNonQueryAsync();
            }
        }

        /// <summary>
        /// Hard-deletes a client and its related rows. If any checked table still holds rows for
        /// the client, it stops early and reports those tables. Otherwise it deletes table by table
        /// in one retried transaction and records per-table counts.
        /// </summary>
        public async Task<DeleteClientResult> HardDeleteClientAsync(DeleteClientOptions options)
        {
            // Deletes run in this order. ClientsToClientGroupings is handled by the grouping path
            // rather than a plain DELETE.
            List<string> tableList = new List<string>()
            {
                "ClientDisclaimers",
                "ClientDiscountEffectiveDates",
                "ClientNotes",
                "ClientPreferences",
                "Quotes",
                "ClientsShipAddresses",
                "ClientsToBrands",
                "ClientsToClients",
                "ClientsToClientGroupings",
                "ClientsToCustomerListPriceCodes",
                "ClientsToDiscountCodes",
                "ClientsToPayTerms",
                "ClientsToPriceBooks",
                "ClientsToReports",
                "ClientsToSalesRep",
                "ClientsToWarranties",
                "Discounts2Clients"
            };

            // ClientsShipAddresses and ClientsToClients do not block the delete, while
            // ClientsToPKVendorClients does. Quotes is in the check list, so a client with any
            // quote cannot be deleted here.
            List<string> tableListCheck = new List<string>(tableList.Where(x => x != "ClientsShipAddresses" && x != "ClientsToClients" && x != "DefaultQuoteData"));
            tableListCheck.Add("ClientsToPKVendorClients");

            // Set before the grouping path runs so its change logs record this user.
            this.gUserID = options.UserId;

            DeleteClientResult deleteResult = new DeleteClientResult(options);

            // The in-use check runs outside the delete transaction, on its own retried connection.
            if (tableListCheck.Count > 0)
            {
                List<string> ClientsTables = await CheckForClientTablesIsUseAsync(options.ClientID, tableListCheck);

                if (ClientsTables?.Count > 0)
                {
                    // Example: data in ClientNotes and Quotes gives " Delete not allowed because
                    // it is in use in - ClientNotes, Quotes", appended to any existing message.
                    // Success is not set to true on this path.
                    deleteResult.ErrorMessage += " Delete not allowed because it is in use in - ";
                    deleteResult.ErrorMessage += string.Join(", ", ClientsTables.ToArray());

                    return deleteResult;
                }
            }

            // Success is set before the deletes run, and it is reset only if a SqlException
            // escapes the retry helper.
            deleteResult.Success = true;

            try
            {
                // Every table is deleted in the same transaction, so a failure rolls back the
                // earlier tables' deletes along with it.
                await m_oRetry.ExecuteWithRetryAsync(async (conn, trans) =>
                {

                    foreach (var table in tableList)
                    {
                        DeleteClientTableResult delResult = await GetDeleteClientTableTaskAsync(conn, trans, options.ClientID, table, options.SyncEnabled);

                        // A null result still records a count of 0 for the table but adds no sync
                        // entry.
                        if (delResult != null)
                        {
                            deleteResult.RecordsDeletedCounts.Add(new KeyValuePair<string, int>(delResult.TableName, delResult.RecordsDeleted));
                            deleteResult.SyncDeletedResults.Add(new DeleteClientSyncDeleteResult(delResult.TableName, delResult.SyncDeletedIDs));
                        }
                        else
                        {
                            deleteResult.RecordsDeletedCounts.Add(new KeyValuePair<string, int>(table, 0));
                        }
                    }

                });
            }
            catch (SqlException sqlEx)
            {
                deleteResult.Success = false;
                deleteResult.ErrorMessage = sqlEx.Message;
            }

            return deleteResult;
        }

        /// <summary>
        /// Returns the names of the given tables that hold any row for the client. An empty list
        /// means nothing blocks the delete.
        /// </summary>
        private async Task<List<string>> CheckForClientTablesIsUseAsync(Guid clientID, List<string> tablesToCheck)
        {
            var checkResults = await m_oRetry.ExecuteWithRetryAsync(async (conn) =>
            {
                List<string> resultList = new List<string>();

                // One connection cannot safely run more than one command at once, so each check
                // is awaited before the next starts, whether or not MARS is on.
                foreach (string tableName in tablesToCheck)
                {
                    // Each check adds either the table name or null, so this list has one entry
                    // per table checked.
                    resultList.Add(await GetCheckTableForClientDataTaskAsync(conn, clientID, tableName));
                }

                return resultList;
            });

            // Nulls and blank names are dropped and repeats are removed, leaving only the tables
            // that still hold data.
            return checkResults.Distinct().Where(t => !String.IsNullOrWhiteSpace(t)).ToList();
        }

        /// <summary>
        /// Picks the column that links a table to the client. ClientsToPKVendorClients stores it as
        /// PKVendorClientID; every other table uses ClientID.
        /// </summary>
        private async Task<string> GetCheckTableForClientDataTaskAsync(SqlConnection conn, Guid clientID, string tableName)
        {
            if (tableName == "ClientsToPKVendorClients")
            {
                return await CheckTableForClientDataAsync(conn, clientID, tableName, "PKVendorClientID");
            }

            return await CheckTableForClientDataAsync(conn, clientID, tableName);
        }

        private async Task<string> CheckTableForClientDataAsync(SqlConnection conn, Guid clientID, string tableName, string clientIdColumn = "ClientID")
        {
            // The table and column names are placed into the SQL text directly. Only the client ID
            // is a parameter.
            string checkCommandText = $@"SELECT 1 FROM {tableName}
                                WHERE {clientIdColumn} = @ClientID";

            string tableResult = null;

            using (SqlCommand checkCmd = new SqlCommand(checkCommandText, conn))
            {
                checkCmd.Parameters.AddWithValue("@ClientID", clientID);

                // ExecuteScalar returns 1 when a row matches and null when none does, and
                // Convert.ToBoolean turns those into true and false.
                if (Convert.ToBoolean(await checkCmd.ExecuteScalarAsync()))
                {
                    tableResult = tableName;
                }
            }

            return tableResult;
        }

        /// <summary>
        /// Chooses how one table's rows are deleted. Some tables have their own routine; the rest
        /// fall through to the generic delete by ClientID.
        /// </summary>
        private async Task<DeleteClientTableResult> GetDeleteClientTableTaskAsync(SqlConnection conn, SqlTransaction trans, Guid clientID, string tableName, bool syncEnabled)
        {
            switch (tableName)
            {
                // Ship addresses take their own routine, which is also given the sync flag.
                case "ClientsShipAddresses":
                    return await DeleteShippingAddressesForClientsAsync(conn, trans, clientID, syncEnabled);
                case "TwoStepCompany":
                    return await DeleteTwoStepCompaniesForClientAsync(conn, trans, clientID);
                case "ClientsToClientGroupings":
                    await ProcessAllClientGroupingsForCopyOrDeleteAsync(conn, trans, clientID);
                    return new DeleteClientTableResult(tableName);
                // As in the copy, the client is matched as ChildClientID, so only links where it
                // is the child are removed.
                case "ClientsToClients":
                    return await DeleteClientDataFromTableAsync(conn, trans, clientID, "ClientsToClients", "ChildClientID");
                case "ClientsToPayTerms":
                    // With sync on, the output variant is used to return the deleted IDs from the
                    // named column. With sync off, the break falls through to the plain delete.
                    if (syncEnabled)
                    {
                        return await DeleteClientDataFromTableWithOutputAsync(conn, trans, clientID, tableName, "PayTermsID");
                    }
                    break;
                case "ClientsToSalesRep":
                    if (syncEnabled)
                    {
                        return await DeleteClientDataFromTableWithOutputAsync(conn, trans, clientID, tableName, "SalesRepID");
                    }
                    break;
                case "Discounts2Clients":
                    if (syncEnabled)
                    {
                        return await DeleteClientDataFromTableWithOutputAsync(conn, trans, clientID, tableName, "DiscountID");
                    }
                    break;
            }

            // Quotes and the other tables without a case reach here, as do the sync-aware tables
            // when sync is off, and rows are deleted by ClientID.
            return await DeleteClientDataFromTableAsync(conn, trans, clientID, tableName);
        }
        
        #endregion

    }
}
