/*
 * Reads and writes payment terms, client links to sales reps and shipping methods, quote-header
 * lookup data and fax queue records in SQL Server. Every public method passes a lambda to
 * m_oRetry.ExecuteWithRetry, which hands it a connection, and for the save methods also a
 * transaction that each command is enlisted in. The private helpers take the caller's connection
 * instead of opening their own, so GetBaseQuoteHeaderAvailableData and the public GetPayTerms can
 * reuse them on the connection they were given. Readers reuse one mapping helper,
 * GetPayTermsFromDataReader, which needs to be told which columns the query actually selected.
 * Saves that replace a set of link rows delete the existing rows first and then insert the new
 * list through a SqlDataAdapter.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Loads one dealer/customer payment term through the dbo.GetDealerCustomerPaymentTerm
        /// stored procedure and maps the first result row. Only the first row is read, and any
        /// other rows are ignored.
        /// </summary>
        public override DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID)
        {
            return m_oRetry.ExecuteWithRetry<DealerCustomerPaymentTerm>(conn =>
            {
                // Created before the query runs, so a non-matching ID returns this empty object
                // rather than null, unlike GetPayTerm below.
                DealerCustomerPaymentTerm oDealerCustomerPaymentTerm = new DealerCustomerPaymentTerm();
                using (SqlCommand selectCommand = new SqlCommand("dbo.GetDealerCustomerPaymentTerm", conn))
                {
                    selectCommand.CommandType = CommandType.StoredProcedure;
                    // The C# argument is paymentTermID, but the procedure parameter is named
                    // @PaymentTermsID.
                    selectCommand.Parameters.AddWithValue("@PaymentTermsID", paymentTermID);
                    using (SqlDataReader oDR = selectCommand.ExecuteReader())
                    {
                        if (oDR.Read())
                        {
                            // This is a direct unboxing cast, so the column must come back as int
                            // and must not be NULL. Every other column below is checked for DBNull
                            // first.
                            oDealerCustomerPaymentTerm.PaymentTermsID = (Int32)oDR["PaymentTermsID"];

                            if (oDR["PaymentTermCode"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.PaymentTermCode = (String)oDR["PaymentTermCode"];

                            if (oDR["PaymentTermDesc"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.PaymentTermDesc = (String)oDR["PaymentTermDesc"];

                            if (oDR["StdFlag"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.StdFlag = Convert.ToBoolean(oDR["StdFlag"]);

                            // Stored integers are cast to the enum without a range check, so an
                            // unknown value such as 9 becomes an unnamed DueTypes value instead of
                            // failing.
                            if (oDR["DueType"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DueType = (DueTypes)Convert.ToInt32(oDR["DueType"]);

                            if (oDR["DueValue"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DueValue = (String)oDR["DueValue"];

                            if (oDR["DiscountType"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DiscountType = (DiscountTypes)Convert.ToInt32(oDR["DiscountType"]);

                            if (oDR["DiscountValue"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DiscountValue = (String)oDR["DiscountValue"];

                            if (oDR["DiscountAmtType"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DiscountAmtType = (DiscountAmountTypes)Convert.ToInt32(oDR["DiscountAmtType"]);

                            if (oDR["DiscountAmtValue"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.DiscountAmtValue = Convert.ToDouble(oDR["DiscountAmtValue"]);

                            if (oDR["PrePaid"] != DBNull.Value)
                                oDealerCustomerPaymentTerm.PrePaid = Convert.ToBoolean(oDR["PrePaid"]);
                        }
                    }
                }
                return oDealerCustomerPaymentTerm;
            });
        }

        //Added extra arguments because the sql command needs this to work
        private PayTerms GetPayTermsFromDataReader(SqlDataReader oReader, bool HasClientAssociationFields, Guid? PayTermsID, string PayTermsCode)
        {
            // Maps the current reader row to a PayTerms. The caller must position the reader on a
            // row first. When the caller already knows the ID or code, it passes it in because its
            // query leaves that column out, and reading a column that is not in the result set
            // throws IndexOutOfRangeException.
            PayTerms oPayTerm = new PayTerms();

            // Any non-null Guid, including Guid.Empty, is taken as given, and then the PayTermsID
            // column is not read.
            if (PayTermsID != default(Guid?))
            {
                oPayTerm.PayTermsID = PayTermsID.Value;
            }
            else
            {
                // Unboxing cast, so when no ID is passed in, the query must select a non-null
                // uniqueidentifier PayTermsID.
                oPayTerm.PayTermsID = (Guid)oReader["PayTermsID"];
            }

            if (PayTermsCode != null)
            {
                // if the PayTermsCode was passed in, the query does not return it
                oPayTerm.PayTermsCode = PayTermsCode;
            }
            else
            {
                // Read by name only on this branch, so queries that are given the code may omit
                // the column.
                object oVal = oReader["PayTermsCode"];
                if (oVal != DBNull.Value)
                    oPayTerm.PayTermsCode = oVal.ToString();
            }

            // Each optional column is left at the PayTerms default when it is DBNull, so a NULL
            // DiscountPct stays at its default rather than becoming 0 explicitly.
            object obj = oReader["Terms"];
            if (obj != DBNull.Value)
                oPayTerm.Terms = obj.ToString();

            obj = oReader["Abbrev"];
            if (obj != DBNull.Value)
                oPayTerm.Abbrev = obj.ToString();

            obj = oReader["DiscountPct"];
            if (obj != DBNull.Value)
                oPayTerm.DiscountPct = Convert.ToSingle(obj);

            obj = oReader["DiscountDay"];
            if (obj != DBNull.Value)
                oPayTerm.DiscountDay = Convert.ToInt32(obj);

            obj = oReader["InvoiceDay"];
            if (obj != DBNull.Value)
                oPayTerm.InvoiceDay = Convert.ToInt32(obj);

            obj = oReader["Notes"];
            if (obj != DBNull.Value)
                oPayTerm.Notes = obj.ToString();

            obj = oReader["AlwaysVisible"];
            if (obj != DBNull.Value)
                oPayTerm.AlwaysVisible = Convert.ToBoolean(obj);

            // handle the if the ClientID column is there and the ExtraField1 column is there
            if (HasClientAssociationFields == true)
            {
                // ClientID will not be DBNull if the row is matched... If it IS there, this pay term is associated witht his client
                if (oReader["ClientID"] != DBNull.Value)
                {
                    // Filled only through the LEFT OUTER JOIN on ClientsToPayTerms. A non-null
                    // ClientID means the join matched for the requested client, and otherwise the
                    // flag keeps its default.
                    oPayTerm.IsClientAssociated = true;
                }

                obj = oReader["ExtraField1"];
                if (obj != DBNull.Value)
                {
                    oPayTerm.PayTermsCustom = obj.ToString();
                }
            }

            return oPayTerm;
        }

        /// <summary>
        /// Looks up a single pay term by its ID. It returns default(PayTerms) when no row matches.
        /// </summary>
        public override PayTerms GetPayTerm(Guid PayTermsID)
        {
            return m_oRetry.ExecuteWithRetry<PayTerms>(conn =>
            {
                var result = default(PayTerms);
                // PayTermsID is not selected because the caller already has it, and it is passed
                // to the mapper below.
                SqlCommand selectCommand = new SqlCommand("SELECT PT.PayTermsCode,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible FROM PayTerms PT WHERE PT.PayTermsID = @PayTermsID", conn);
                selectCommand.CommandType = CommandType.Text;
                SqlParameter oPram = new SqlParameter("@PayTermsID", SqlDbType.UniqueIdentifier);
                oPram.Value = PayTermsID;
                selectCommand.Parameters.Add(oPram);

                using (SqlDataReader oSqlDataReader = selectCommand.ExecuteReader())
                {
                    if (oSqlDataReader.Read())
                    {
                        // false tells the mapper not to read ClientID or ExtraField1, which this
                        // query does not select.
                        result = GetPayTermsFromDataReader(oSqlDataReader, false, PayTermsID, null);
                    }
                }

                return result;
            });
        }

        /// <summary>
        /// Looks up a single pay term by code. For a null or empty code it returns
        /// default(PayTerms) without touching the database.
        /// </summary>
        public override PayTerms GetPayTermByCode(string payTermsCode)
        {
            return m_oRetry.ExecuteWithRetry<PayTerms>(conn =>
            {
                var result = default(PayTerms);
                if (!String.IsNullOrEmpty(payTermsCode))
                {
                    SqlCommand selectCommand = new SqlCommand("SELECT PT.PayTermsID,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible FROM PayTerms PT WHERE PayTermsCode = @PayTermsCode", conn);
                    selectCommand.CommandType = CommandType.Text;
                    // The parameter's SqlDbType comes from DetermineI18NStatus.GetVarCharType for
                    // this connection string, with a size of 50, so the code is sent with the
                    // string type that call picks for this database.
                    SqlParameter oPram = new SqlParameter("@PayTermsCode", DetermineI18NStatus.GetVarCharType(ConnectionString), 50);
                    oPram.Value = payTermsCode;
                    selectCommand.Parameters.Add(oPram);

                    using (SqlDataReader oSqlDataReader = selectCommand.ExecuteReader())
                    {
                        if (oSqlDataReader.Read())
                        {
                            // The code is passed through because the SELECT omits PayTermsCode.
                            result = GetPayTermsFromDataReader(oSqlDataReader, false, null, payTermsCode);
                        }
                    }
                }

                return result;
            });
        }

        public override PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID)
        {
            return m_oRetry.ExecuteWithRetry<PayTerms>(conn =>
            {
                var result = default(PayTerms);
                // Finds the pay term assigned to a client ship address by joining
                // ClientsShipAddresses.PayTermsID to PayTerms. No row, and so default(PayTerms),
                // is returned when the address is missing or has no matching pay term.
                SqlCommand selectCommand = new SqlCommand("SELECT PT.PayTermsID,PT.PayTermsCode,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible FROM PayTerms PT INNER JOIN ClientsShipAddresses ON ClientsShipAddresses.PayTermsID = PT.PayTermsID WHERE ClientsShipAddresses.ID = @ClientsShipAddressesID", conn);
                selectCommand.CommandType = CommandType.Text;

                SqlParameter oPram = new SqlParameter("@ClientsShipAddressesID", SqlDbType.UniqueIdentifier);
                oPram.Value = ClientShipAddressID;
                selectCommand.Parameters.Add(oPram);

                using (SqlDataReader oSqlDataReader = selectCommand.ExecuteReader()) 
                {
                    if (oSqlDataReader.Read())
                    {
                        // This query selects both ID and code, so both are read from the reader.
                        result = GetPayTermsFromDataReader(oSqlDataReader, false, null, null);
                    }
                }

                return result;
            });
        }

        // internal, doesn't open a new connection.
        /// <summary>
        /// This gets pay terms based on whether or not the paay term is always visible, or the client is connected to it.  In the web version this looks at the UserToken that is passed in, in the web, the user token has a CustomerID value.  
        /// </summary>
        /// <param name="ClientID">This is the CUSTOMER ID for the client.</param>
        /// <returns></returns>
        private PayTermsList GetPayTerms(Guid? ClientID, SqlConnection pplusConn)
        {
            // Builds its SQL text step by step, and the shape depends on ClientID.
            var result = new PayTermsList();
            // Three cases. null means no join and no WHERE, so every pay term is returned.
            // Guid.Empty means no join, so only rows with AlwaysVisible = 1 are returned. A real
            // ID adds the client join and returns always-visible rows plus rows linked to that
            // client.
            bool bClientIDProvided = ClientID.HasValue && ClientID.Value != Guid.Empty;

            string comm = "SELECT PT.PayTermsID,PT.PayTermsCode,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible";
            if (bClientIDProvided)
            {
                // These two columns exist only when the join is added, which is why the same flag
                // is later passed to the mapper as HasClientAssociationFields.
                comm += ",CTPT.ClientID,CTPT.ExtraField1";
            }
            comm += " FROM PayTerms PT ";
            if (bClientIDProvided)
            {
                // The ClientID condition sits in the ON clause, not the WHERE, so unlinked pay
                // terms still come back with a NULL CTPT.ClientID instead of being dropped.
                comm += " LEFT OUTER JOIN ClientsToPayTerms CTPT ON (CTPT.PayTermsID = PT.PayTermsID AND CTPT.ClientID = @ClientID)";
            }
            // Tested with HasValue, not bClientIDProvided, so a Guid.Empty argument still gets the
            // AlwaysVisible filter.
            if (ClientID.HasValue)
            {
                comm += " WHERE PT.AlwaysVisible = 1";
                if (bClientIDProvided)
                {
                    // OR applies after the join, so a pay term linked to the client is included
                    // even when AlwaysVisible is 0.
                    comm += " OR CTPT.ClientID IS NOT NULL";
                }
            }
            // This ordering holds for the returned list only when the regrouping below does not
            // run.
            comm += " ORDER BY PT.PayTermsCode";

            SqlCommand selectCommand = new SqlCommand(comm, pplusConn);
            selectCommand.CommandType = CommandType.Text;

            // The @ClientID parameter is added only when the SQL text references it.
            if (bClientIDProvided)
            {
                SqlParameter oPram = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                oPram.Value = ClientID.Value;
                selectCommand.Parameters.Add(oPram);
            }

            using (SqlDataReader oSqlDataReader = selectCommand.ExecuteReader())
            {
                while (oSqlDataReader.Read())
                {
                    // Each row is mapped with the same column flag that decided the SELECT list.
                    result.Add(GetPayTermsFromDataReader(oSqlDataReader, bClientIDProvided, null, null));
                }
            }

            // With a real client and at least two rows, the list is rebuilt with linked pay terms
            // first, then the rest. For example, codes A (always visible), B (linked) and C (both)
            // come back in the order B, C, A.
            if (bClientIDProvided && result.Count > 1)
            {
                PayTermsList oResults = new PayTermsList();
                // add in all the client associated data first
                foreach (PayTerms payTermsItem in result)
                {
                    // Within each group the code order from ORDER BY is kept, because both loops
                    // walk the sorted result.
                    if (payTermsItem.IsClientAssociated)
                        oResults.Add(payTermsItem);
                }

                // now add in the data that is flagged as always visible
                foreach (PayTerms roPayTermsItem in result)
                {
                    // Excluding client-associated rows keeps a row that is both linked and always
                    // visible from being added twice.
                    if (roPayTermsItem.AlwaysVisible && !roPayTermsItem.IsClientAssociated)
                        oResults.Add(roPayTermsItem);
                }

                // now set the return PayTerm List collection to our new return list
                result = oResults;
                // since we had to put in multiple collections, we can't sort this data unless we implement an interface and overload the sort method
            }

            // Every row the WHERE clause lets through is either always visible or linked, so the
            // regrouping drops no rows.
            return result;
        }

        /// <summary>
        /// Public entry point. It runs the private overload on the connection supplied by m_oRetry.
        /// </summary>
        public override PayTermsList GetPayTerms(Guid? ClientID)
        {
            return m_oRetry.ExecuteWithRetry<PayTermsList>(conn => GetPayTerms(ClientID, conn));
        }

        /// <summary>
        /// Gathers the lookup lists a quote header needs, all on one connection. Client-specific
        /// reads are skipped for empty IDs, and sales reps and pay terms are loaded only when
        /// HaveQuote is true.
        /// </summary>
        public override BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(Guid ClientID,
            Guid ClientShippingAddressID, bool IsManufacturer, bool HaveQuote, DateTime discountDate, Int32 QuotePromotionID)
        {
            return m_oRetry.ExecuteWithRetry<BaseQuoteHeaderAvailableData>(conn =>
            {
                BaseQuoteHeaderAvailableData bqhaData = new BaseQuoteHeaderAvailableData();

                #region ClientData
                // Guid.Empty skips the Clients lookup, leaving the client fields of bqhaData at
                // their defaults.
                if (ClientID != Guid.Empty)
                {
                    SqlCommand selectCommand = new SqlCommand("SELECT Installation,RetentionBillDateTimespan,DefaultHeldItemDeliveryMethod,DefaultSalesRep FROM Clients WHERE ClientID = @ClientID", conn);
                    selectCommand.CommandType = CommandType.Text;

                    SqlParameter oPram = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                    oPram.Value = ClientID;
                    selectCommand.Parameters.Add(oPram);

                    // The reader is disposed before the helper calls below issue their own
                    // commands on the same connection. SqlConnection allows only one open reader
                    // at a time unless multiple active result sets is enabled.
                    using (SqlDataReader readerClient = selectCommand.ExecuteReader())
                    {
                        if (readerClient.Read())
                        {
                            object objData = readerClient["Installation"];
                            if (objData != DBNull.Value)
                                bqhaData.ClientInstallation = Convert.ToInt32(objData);

                            objData = readerClient["RetentionBillDateTimespan"];
                            if (objData != DBNull.Value)
                                bqhaData.ClientRetentionBillDateTimespan = Convert.ToInt32(objData);

                            objData = readerClient["DefaultHeldItemDeliveryMethod"];
                            if (objData != DBNull.Value)
                                bqhaData.ClientHeldItemDeliveryMethod = (HeldItemDeliveryMethods)Convert.ToInt32(objData);

                            objData = readerClient["DefaultSalesRep"];
                            if (objData != DBNull.Value)
                                bqhaData.ClientDefaultSalesRepID = (Guid)objData;
                        }
                    }
                }

                #endregion
                #region ClientShippingAddressData

                if (ClientShippingAddressID != Guid.Empty)
                {
                    // Only the default shipping method is fetched here. The full shipping method
                    // list is loaded for every call, even for an empty address ID.
                    bqhaData.ClientShippingAddressDefaultShippingMethodID = GetDefaultShippingMethod(ClientShippingAddressID, conn);
                }
                
                #endregion

                //BusinessSegmentName (Program) changed to be BusinessSegment
                //This will return all BUSINESS SEGMENTS regardless of deleted status
                bqhaData.BusinessSegments = GetBusinessSegments(String.Empty, conn);

                //get non-deleted order ackowledgment types
                bqhaData.OrderTypes = GetOrderTypes(conn);

                //get all shipping branches regardless of deleted status
                bqhaData.ShippingBranches = GetShippingBranches(true, System.Guid.Empty, conn);

                //get all shipping methods (so we can output deleted ones on the POP)
                bqhaData.ShippingMethods = GetShippingMethods(ClientShippingAddressID, !IsManufacturer, conn);

                //get all shipping zones (so we can output deleted ones on the POP)
                bqhaData.ShippingZones = GetShippingZoneList(conn);

                //get expandable header fields 
                bqhaData.QuoteHeaderExpandableFields = GetQuoteHeaderExpandableFields(IsManufacturer, false, conn);

                //Gets only active, deleted flag not being used.
                bqhaData.Promotions = GetActivePromotionsFromDatabaseForQuoteHeader(ClientID, discountDate, QuotePromotionID, conn);

                // The Guid argument becomes a Guid? that always has a value, so the private
                // GetPayTerms never takes its "all rows" path from here. An empty ClientID yields
                // only always-visible pay terms.
                if (HaveQuote)
                {
                    //Just like argument for QuoteDataAccessSQL.GetQuote where dont need all clients, just clients assigned to reps
                    bqhaData.SalesReps = GetSalesPeople(ClientID, conn);
                    //Need to return all active pay terms (non-deleted)
                    bqhaData.PayTerms = GetPayTerms(ClientID, conn);
                }
                else
                {
                    // Empty lists rather than null, so callers can enumerate SalesReps and
                    // PayTerms without checking for null.
                    bqhaData.SalesReps = new SalesRepList();
                    bqhaData.PayTerms = new PayTermsList();
                }

                return bqhaData;
            });
        }
        #region SaveData

        /// <summary>
        /// Replaces the sales reps linked to a client with alData inside one transaction, then
        /// optionally reports the change to the ERP sync and records the last server update.
        /// </summary>
        public override void SaveClientToSalesRep(Guid ClientID, NameGUIDList alData)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Sales rep IDs that are linked now but missing from alData. For example, existing
                // {A, B, C} and new {B, D} give {A, C}.
                List<Guid> oDeletedItems = new List<Guid>();
                // Existing links that are not in the new list are reported to the sync as removals.
                using (SqlCommand existingCommand = new SqlCommand("SELECT SalesRepID FROM ClientsToSalesRep WHERE ClientID = @ClientID", conn, trans))
                {
                    existingCommand.Parameters.AddWithValue("@ClientID", ClientID);
                    existingCommand.CommandType = CommandType.Text;
                    existingCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oExistingReader = existingCommand.ExecuteReader())
                    {
                        while (oExistingReader.Read())
                        {
                            // The column value is converted through its string form, so a
                            // uniqueidentifier or a Guid-formatted string both parse.
                            Guid existingSalesRepID = Guid.Parse(oExistingReader["SalesRepID"].ToString());
                            if (!alData.Contains(existingSalesRepID))
                            {
                                oDeletedItems.Add(existingSalesRepID);
                            }
                        }
                    }
                }

                // This runs after the removals are collected, because the delete would otherwise
                // leave nothing to compare against.
                DeleteClientToSalesRep(conn, ClientID, trans);

                // An empty list just leaves the client with no sales rep links after the delete.
                if (alData.Count > 0)
                {
                    // set up the insert
                    using (SqlCommand selectCommand = new SqlCommand("SELECT * FROM ClientsToSalesRep where ClientID = @ClientID", conn, trans))
                    {
                        selectCommand.Parameters.AddWithValue("@ClientID", ClientID);
                        selectCommand.CommandType = CommandType.Text;
                        selectCommand.CommandTimeout = CommandTimeOut;
                        SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
                        // The builder generates the adapter's INSERT command from this SELECT, and
                        // adapter.Update has no command to run for the new rows without it.
                        SqlCommandBuilder cb = new SqlCommandBuilder(adapter); // required
                        // Loads the table's key information along with the column schema, which
                        // the builder needs to produce the commands.
                        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                        DataSet oData = new DataSet();
                        // After the delete this normally fills no rows. The fill mainly supplies
                        // the table schema for NewRow.
                        adapter.Fill(oData, "ClientsToSalesRep");

                        // ClientID is always present here, so don't check for DBNull values
                        foreach (NameGUID nValue in alData)
                        {
                            // Each entry becomes one new row that Update inserts, with its ID
                            // going to SalesRepID.
                            DataRow oRow = oData.Tables[0].NewRow();
                            oRow["ClientID"] = ClientID;
                            oRow["SalesRepID"] = nValue.ID;

                            oData.Tables[0].Rows.Add(oRow); // insert
                        }
                        // Update sends the INSERT for each added row on the command's connection
                        // and transaction.
                        adapter.Update(oData, "ClientsToSalesRep");
                    }
                }
                
                // Call SendClientToSalesRepUpdate if settings are correct
                if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncClientDataToERP)
                {
                    // Receives the full new list and the computed removals. It is called inside
                    // the lambda, so it runs before the lambda returns.
                    SendClientToSalesRepUpdate(ClientID, alData, oDeletedItems);
                }

                // Runs on every save, including when alData is empty.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });
        }

        /// <summary>
        /// Replaces the shipping methods linked to a client ship address with alData, using the
        /// same delete-then-insert-through-an-adapter pattern as SaveClientToSalesRep but without a
        /// sync step.
        /// </summary>
        public override void SaveClientAddrToShipMethods(Guid ShipID, NameGUIDList alData)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Existing links are removed inside the same transaction before the new set is
                // inserted.
                DeleteClientShipToShipMethods(conn, ShipID, trans);

                if (alData.Count > 0)
                {
                    // set up the insert
                    using (SqlCommand selectCommand = new SqlCommand("SELECT * FROM ClientShippingAddrToShipMethod WHERE ClientShipAddrID = @ClientShipID", conn, trans))
                    {
                        selectCommand.Parameters.AddWithValue("@ClientShipID", ShipID);
                        selectCommand.CommandType = CommandType.Text;
                        selectCommand.CommandTimeout = CommandTimeOut;
                        SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
                        SqlCommandBuilder cb = new SqlCommandBuilder(adapter); // required
                        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                        DataSet oData = new DataSet();
                        adapter.Fill(oData, "ClientShippingAddrToShipMethod");

                        // ClientShipID is always present here, so don't check for DBNull values
                        foreach (NameGUID nValue in alData)
                        {
                            DataRow oRow = oData.Tables[0].NewRow();
                            oRow["ClientShipAddrID"] = ShipID;
                            oRow["ShippingMethodID"] = nValue.ID;
                            // Each entry carries its own FOB value, which is stored per link in
                            // DefaultFOB.
                            oRow["DefaultFOB"] = nValue.FOB;

                            oData.Tables[0].Rows.Add(oRow); // insert
                        }
                        adapter.Update(oData, "ClientShippingAddrToShipMethod");
                    }
                }

                // Called whether or not any links were inserted.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });
        }
        #endregion

        /// <summary>
        /// Reads the client's OrderAckType. A missing client or a NULL column returns
        /// default(OrderAcknowledgementTypes), the enum's zero value.
        /// </summary>
        public override OrderAcknowledgementTypes GetClientReportType(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry<OrderAcknowledgementTypes>(conn =>
            {
                var result = default(OrderAcknowledgementTypes);
                using (SqlCommand selectCommand = new SqlCommand("select OrderAckType from clients where clientid = @ClientID", conn))
                {
                    selectCommand.Parameters.AddWithValue("@ClientID", ClientID);

                    using (SqlDataReader oClientReader = selectCommand.ExecuteReader())
                    {
                        // GetInt32 needs an int column, and the IsDBNull check must come first
                        // because GetInt32 throws on NULL.
                        if (oClientReader.Read() && !oClientReader.IsDBNull(0))
                        {
                            result = (OrderAcknowledgementTypes)oClientReader.GetInt32(0);
                        }
                    }
                }

                return result;
            });
        }

        /// <summary>
        /// Reads DataType from the first row of FaxQueueDataType. With an empty table or a NULL
        /// value it returns the enum's zero value.
        /// </summary>
        public override FaxDataTypes GetFaxDataType()
        {
            return m_oRetry.ExecuteWithRetry<FaxDataTypes>(conn =>
            {
                var result = default(FaxDataTypes);
                using (SqlCommand selectCommand = new SqlCommand("select DataType from FaxQueueDataType", conn))
                {
                    selectCommand.CommandTimeout = CommandTimeOut;
                    selectCommand.CommandType = CommandType.Text;

                    using (SqlDataReader dtrDataType = selectCommand.ExecuteReader())
                    {
                        // Only the first row is considered, so extra rows in the table have no
                        // effect.
                        if (dtrDataType.Read() && !dtrDataType.IsDBNull(0))
                        {
                            result = (FaxDataTypes)dtrDataType.GetInt32(0);
                        }
                    }
                }

                return result;
            });
        }

        /// <summary>
        /// Reads SaveToDataBase from the first FaxQueueDataType row as an integer flag.
        /// </summary>
        public override bool SaveFaxDataToDatabase()
        {
            return m_oRetry.ExecuteWithRetry<bool>(conn =>
            {
                // Defaults to true, so an empty table or a NULL value means the fax data is saved.
                bool result = true;
                using (SqlCommand selectCommand = new SqlCommand("select SaveToDataBase from FaxQueueDataType", conn))
                {
                    selectCommand.CommandTimeout = CommandTimeOut;
                    selectCommand.CommandType = CommandType.Text;

                    using (SqlDataReader dtrDataType = selectCommand.ExecuteReader())
                    {
                        if (dtrDataType.Read() && !dtrDataType.IsDBNull(0))
                        {
                            // Any non-zero integer maps to true, for example 2 gives true and 0
                            // gives false.
                            result = Convert.ToBoolean(dtrDataType.GetInt32(0));
                        }
                    }
                }

                return result;
            });
        }


        #region Client Charge and Commission Percentage Functions

        /// <summary>
        /// Passes new charge values for a client to the SaveClientRecordsToProcess stored procedure
        /// inside the supplied transaction.
        /// </summary>
        public override void SaveClientRecordsToProcess(Guid clientID, Double dNewManufacturerCharge, Double dNewDealerCharge,
                                                        Double dNewCustomerCharge, InstallationLineType installerType)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("SaveClientRecordsToProcess", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ClientId", clientID);
                    cmd.Parameters.AddWithValue("@NewDealerCharge", dNewDealerCharge);
                    // The customer charge argument is sent as the procedure's
                    // @NewInstallationCharge parameter.
                    cmd.Parameters.AddWithValue("@NewInstallationCharge", dNewCustomerCharge);
                    cmd.Parameters.AddWithValue("@NewManufacturerCharge", dNewManufacturerCharge);
                    // These two are sent as plain input values, an empty message and 0, and
                    // nothing is read back from them.
                    cmd.Parameters.AddWithValue("@ErrorMessage", "");
                    cmd.Parameters.AddWithValue("@Processed", 0);
                    cmd.Parameters.AddWithValue("@InstallerType", (int)installerType);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        #endregion

        #region save fax queue data
        /// <summary>
        /// Inserts or updates one FaxQueue row by ID through a DataAdapter, then replaces its
        /// secondary rows, all within one transaction.
        /// </summary>
        public override void SaveFaxQueueData(FaxQueueData data)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                DataSet dataSet;
                DataRow dataRow;
                bool update = false;

                using (SqlCommand selectCommand = new SqlCommand("SELECT * FROM FaxQueue where ID = @ID", conn, trans))
                {
                    selectCommand.Parameters.AddWithValue("@ID", data.ID);
                    selectCommand.CommandType = CommandType.Text;
                    selectCommand.CommandTimeout = CommandTimeOut;
                    SqlDataAdapter adapter = new SqlDataAdapter(selectCommand);
                    SqlCommandBuilder cb = new SqlCommandBuilder(adapter);
                    adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dataSet = new DataSet();
                    adapter.Fill(dataSet, "FaxQueue");

                    // Exactly one matching row means update in place. Zero rows means insert a new
                    // one.
                    if (dataSet.Tables[0].Rows.Count == 1)
                    {  //data alreay exists in database so update
                        dataRow = dataSet.Tables[0].Rows[0];
                        update = true;
                    }
                    else
                    {
                        // A new row is added to the table only at the end, after all columns are
                        // set.
                        dataRow = dataSet.Tables[0].NewRow();
                    }

                    dataRow["ID"] = data.ID;
                    // When FaxData is empty the column is not assigned, so an update keeps the
                    // stored data and an insert leaves the column default.
                    if (data.FaxData.Length != 0)   //only store it if it's there
                    {
                        if (data.FaxDataIsZipped == true)
                        {  //the data has already been zipped, so store it in the datbase
                            dataRow["FaxData"] = data.FaxData;
                        }
                        else
                        {   //zip the data before storing it in the database
                            // Data not already zipped is compressed here, so the column always
                            // holds zipped bytes when the flag is honored by callers.
                            dataRow["FaxData"] = Zip.ZipData(data.FaxData);
                        }
                    }

                    // Like FaxData and ParentIntID, FileName is assigned only when present. An
                    // empty value keeps any existing stored value on update, whereas the other
                    // optional fields below are cleared to NULL.
                    if (data.FileAndPath != null
                        && data.FileAndPath.Length > 0)   //only store it if it's there
                    {
                        dataRow["FileName"] = data.FileAndPath;
                    }

                    // Enum fields are stored as their integer values.
                    dataRow["FaxDataType"] = Convert.ToInt32((int)data.FaxDataType);
                    dataRow["FaxSource"] = Convert.ToInt32((int)data.FaxDataSource);
                    dataRow["FaxStatus"] = Convert.ToInt32((int)data.FaxStatus);

                    dataRow["QueueDate"] = data.QueueDate;
                    dataRow["SubmitterUserID"] = data.SubmitterUserID;
                    dataRow["TryCount"] = data.TryCount;
                    // Guid.Empty is treated as "no parent" and stored as NULL.
                    if (data.ParentID != Guid.Empty)
                    {
                        dataRow["ParentID"] = data.ParentID;
                    }
                    else
                    {
                        dataRow["ParentID"] = System.DBNull.Value;
                    }

                    // Zero means no integer parent, and the column is then left untouched.
                    if (data.ParentIntID != 0)
                        dataRow["ParentIntID"] = data.ParentIntID;

                    dataRow["ParentIDType"] = Convert.ToInt32((int)data.FaxDataParentIDType);

                    // DateTime.MinValue is the "not sent" sentinel and becomes NULL. HoldDate
                    // below uses the same rule.
                    if (data.SentDate != DateTime.MinValue)
                    {
                        dataRow["SentDate"] = data.SentDate;
                    }
                    else
                    {
                        dataRow["SentDate"] = System.DBNull.Value;
                    }

                    if (data.ErrorMessage != null &&
                        data.ErrorMessage.Length > 0)   //save the fax error message if there is one
                    {
                        dataRow["ErrorMessage"] = data.ErrorMessage;
                    }
                    else
                    {
                        dataRow["ErrorMessage"] = System.DBNull.Value;
                    }
                    if (data.IntegrationID != null && data.IntegrationID.Length > 0)
                    {
                        dataRow["IntegrationID"] = data.IntegrationID;
                    }
                    else
                    {
                        dataRow["IntegrationID"] = System.DBNull.Value;
                    }

                    //save fax number
                    if (data.FaxNumber != null &&
                        data.FaxNumber.Length > 0)
                    {
                        dataRow["FaxNumber"] = data.FaxNumber;
                    }
                    else
                    {
                        dataRow["FaxNumber"] = System.DBNull.Value;
                    }

                    //save fax number
                    if (data.FaxNumberFrom != null &&
                        data.FaxNumberFrom.Length > 0)
                    {
                        dataRow["FaxNumberFrom"] = data.FaxNumberFrom;
                    }
                    else
                    {
                        dataRow["FaxNumberFrom"] = System.DBNull.Value;
                    }

                    // save email address from
                    if (data.EmailAddressFrom != null &&
                        data.EmailAddressFrom.Length > 0)
                    {
                        dataRow["EmailAddressFrom"] = data.EmailAddressFrom;
                    }
                    else
                    {
                        dataRow["EmailAddressFrom"] = System.DBNull.Value;
                    }

                    // save email address
                    if (data.Email != null && data.Email.Length > 0)
                    {
                        dataRow["EmailAddress"] = data.Email;
                    }
                    else
                    {
                        dataRow["EmailAddress"] = System.DBNull.Value;
                    }

                    // save header (fax subject, email subject)
                    if (data.Header != null && data.Header.Length > 0)
                    {
                        dataRow["Header"] = data.Header;
                    }
                    else
                    {
                        dataRow["Header"] = System.DBNull.Value;
                    }

                    // save hold date
                    if (data.HoldDate != DateTime.MinValue)
                    {
                        dataRow["HoldDate"] = data.HoldDate;
                    }
                    else
                    {
                        dataRow["HoldDate"] = System.DBNull.Value;
                    }

                    if (data.EmailBody != null && data.EmailBody.Length > 0)
                    {
                        dataRow["EmailBody"] = data.EmailBody;
                    }
                    else
                    {
                        dataRow["EmailBody"] = System.DBNull.Value;
                    }

                    // A row fetched for update is already in the table, so only a new row is added
                    // here. Adding it twice would throw.
                    if (!update)
                    {
                        dataSet.Tables[0].Rows.Add(dataRow);
                    }
                    // The builder created above supplies the INSERT or UPDATE command for this
                    // row.
                    adapter.Update(dataSet, "FaxQueue");
                }

                // Existing secondary rows are deleted first, so the save below replaces the whole
                // set with FaxQueueSecondaryList.
                DeleteFaxQueueSecondary(data.ID, conn, trans);

                // Runs on the same connection and transaction after the main row is written.
                SaveFaxQueueSecondary(data.ID, data.FaxQueueSecondaryList, conn, trans);
            });
        }
        #endregion
    }
}
