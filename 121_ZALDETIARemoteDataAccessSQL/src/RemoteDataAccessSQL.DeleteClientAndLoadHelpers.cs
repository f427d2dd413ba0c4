/*
 * Deletes a client and loads installation charges and client invoice report settings for
 * RemoteDataAccessSQL. DeleteClientAsync first refuses the delete when any listed dependent table
 * still refers to the client. Otherwise it runs all deletes in one retried connection and
 * transaction: it removes the client's parent and child links, then deletes the client's rows
 * table by table and records the deleted IDs. If client data sync to the ERP is enabled, it then
 * sends delete or update messages built from those IDs. The nested query classes read rows from
 * stored procedures into result objects, and two enums describe a line-item table bitmask and a
 * sequence of quote loading steps.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Data;
using System.Runtime.Caching;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Each member except None is a distinct power of two, so members can be OR-ed into one
        /// mask. For example, LineItemDates | LineItemsTaxes is 16 + 2048 = 2064. The 19 flags run
        /// from 1 to 262144, and all of them together make 524287, which fits easily in an int.
        /// </summary>
        [Flags]
        private enum LineItemTables
        { 
            /// <summary>
            /// The empty mask. Enum.HasFlag(None) returns true for any value, so test for None by
            /// equality instead.
            /// </summary>
            None = 0,
            LineItemAccessoryManagement = 1,
            LineItemAdditionalDrawings = 2,
            LineItemCostMods = 4,
            LineItemCustomerPriceMods = 8,
            LineItemDates = 16,
            LineItemDiscounts = 32,
	        LineItemDiscountCodes =	64,
	        LineItemHeldItems =	128,
            LineItemInstallationCharges = 256,
	        LineItemRetentions = 512,
            LineItemsSpecialOrderAttachment = 1024,
	        LineItemsTaxes = 2048,
            LineItemTouchTimes = 4096,
            LineItemWarranties = 8192,
            POLineItems = 16384,
            LineItemTwoStepCompanyDiscounts = 32768,
            LineItemPromotions = 65536,
            LineItemCustomerPromotions = 131072,
            LineitemEDIString = 262144
        };

        private sealed partial class InstallationChargesQuery
        {
            /// <summary>
            /// Treats a database NULL as "no value" so the caller can leave the matching property
            /// at its default. A column name missing from the result set throws from the reader's
            /// indexer rather than returning false.
            /// </summary>
            private static bool HasValue(SqlDataReader reader, string column)
            {
                return reader[column] != DBNull.Value;
            }

            /// <summary>
            /// Streams every row of InstallationChargesGetAll into a new InstallationCharge, then
            /// fills each charge's ranges in a second pass. It returns an empty list when the
            /// procedure yields no rows.
            /// </summary>
            internal InstallationChargeList LoadInstallationCharges(SqlConnection conn)
            {
                InstallationChargeList charges = new InstallationChargeList();

                using (SqlCommand cmd = new SqlCommand())
                {
                    cmd.Connection = conn;
                    cmd.CommandText = "InstallationChargesGetAll";
                    cmd.CommandType = CommandType.StoredProcedure;

                    // Each filter is sent only when it is set. A filter that is not set is left
                    // out of the parameter list entirely rather than sent as NULL.
                    if (useLicenseFiltering)
                        cmd.Parameters.AddWithValue("@LicenseID", licenseID);
                    if (clientID.HasValue)
                        cmd.Parameters.AddWithValue("@ClientID", clientID);
                    if (chargeName != null)
                        cmd.Parameters.AddWithValue("@ChargeName", chargeName);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            InstallationCharge charge = new InstallationCharge();
                            // Columns read without a HasValue check must never be NULL, because
                            // Convert.ToInt32 and the other Convert calls throw
                            // InvalidCastException on DBNull.
                            charge.ChargeID = Convert.ToInt32(reader["InstallationChargeID"]);
                            // A NULL ChargeName becomes an empty string, because DBNull.ToString()
                            // returns String.Empty.
                            charge.ChargeName = reader["ChargeName"].ToString();
                            if (HasValue(reader, "CategoryID"))
                                charge.CategoryID = Convert.ToInt32(reader["CategoryID"]);

                            // dealer side
                            charge.DealerChargeType = (InstallationChargeTypes)Convert.ToByte(reader["DealerChargeType"]);
                            // The column is read as a byte and cast to the enum. A stored number
                            // with no matching enum member still casts without error.
                            if (HasValue(reader, "DealerMaterialType"))
                                charge.DealerMaterialType = (InstallationMaterialTypes)Convert.ToByte(reader["DealerMaterialType"]);
                            if (HasValue(reader, "DealerMaterialPrice"))
                                charge.DealerMaterialPrice = Convert.ToDecimal(reader["DealerMaterialPrice"]);
                            if (HasValue(reader, "DealerMaterialPercent"))
                                charge.DealerMaterialPercent = Convert.ToDecimal(reader["DealerMaterialPercent"]);
                            if (HasValue(reader, "DealerMaterialUsesChargeQty"))
                                charge.DealerMaterialUsesChargeQty = Convert.ToBoolean(reader["DealerMaterialUsesChargeQty"]);
                            if (HasValue(reader, "DealerLaborType"))
                                charge.DealerLaborType = (InstallationLaborTypes)Convert.ToByte(reader["DealerLaborType"]);
                            if (HasValue(reader, "DealerLaborPrice"))
                                charge.DealerLaborPrice = Convert.ToDecimal(reader["DealerLaborPrice"]);
                            if (HasValue(reader, "DealerLaborPercent"))
                                charge.DealerLaborPercent = Convert.ToDecimal(reader["DealerLaborPercent"]);
                            if (HasValue(reader, "DealerLaborUsesChargeQty"))
                                charge.DealerLaborUsesChargeQty = Convert.ToBoolean(reader["DealerLaborUsesChargeQty"]);
                            if (HasValue(reader, "DealerQuantityType"))
                                charge.DealerQuantityType = (InstallationQuantityTypes)Convert.ToByte(reader["DealerQuantityType"]);
                            // Quantity, markup flag and tax selection are required on the dealer
                            // side, and the customer block below follows the same pattern.
                            charge.DealerChargeQuantity = Convert.ToDecimal(reader["DealerChargeQuantity"]);
                            charge.DealerApplyMarkupsDiscounts = Convert.ToBoolean(reader["DealerApplyMarkupsDiscounts"]);
                            charge.DealerTaxSelection = (InstallationTaxSelections)Convert.ToByte(reader["DealerTaxSelection"]);

                            // customer side
                            charge.CustomerChargeType = (InstallationChargeTypes)Convert.ToByte(reader["CustomerChargeType"]);
                            if (HasValue(reader, "CustomerMaterialType"))
                                charge.CustomerMaterialType = (InstallationMaterialTypes)Convert.ToByte(reader["CustomerMaterialType"]);
                            if (HasValue(reader, "CustomerMaterialPrice"))
                                charge.CustomerMaterialPrice = Convert.ToDecimal(reader["CustomerMaterialPrice"]);
                            if (HasValue(reader, "CustomerMaterialPercent"))
                                charge.CustomerMaterialPercent = Convert.ToDecimal(reader["CustomerMaterialPercent"]);
                            if (HasValue(reader, "CustomerMaterialUsesChargeQty"))
                                charge.CustomerMaterialUsesChargeQty = Convert.ToBoolean(reader["CustomerMaterialUsesChargeQty"]);
                            if (HasValue(reader, "CustomerLaborType"))
                                charge.CustomerLaborType = (InstallationLaborTypes)Convert.ToByte(reader["CustomerLaborType"]);
                            if (HasValue(reader, "CustomerLaborPrice"))
                                charge.CustomerLaborPrice = Convert.ToDecimal(reader["CustomerLaborPrice"]);
                            if (HasValue(reader, "CustomerLaborPercent"))
                                charge.CustomerLaborPercent = Convert.ToDecimal(reader["CustomerLaborPercent"]);
                            if (HasValue(reader, "CustomerLaborUsesChargeQty"))
                                charge.CustomerLaborUsesChargeQty = Convert.ToBoolean(reader["CustomerLaborUsesChargeQty"]);
                            if (HasValue(reader, "CustomerQuantityType"))
                                charge.CustomerQuantityType = (InstallationQuantityTypes)Convert.ToByte(reader["CustomerQuantityType"]);
                            charge.CustomerChargeQuantity = Convert.ToDecimal(reader["CustomerChargeQuantity"]);
                            charge.CustomerApplyMarkupsDiscounts = Convert.ToBoolean(reader["CustomerApplyMarkupsDiscounts"]);
                            charge.CustomerTaxSelection = (InstallationTaxSelections)Convert.ToByte(reader["CustomerTaxSelection"]);

                            charges.Add(charge);
                        }
                    }
                }

                // Ranges are loaded only after the reader is disposed, so no reader is still open
                // on conn while each range lookup runs on it. The range lookup runs once per
                // charge.
                foreach (InstallationCharge charge in charges)
                    dds.InstallationRangesForChargeGet(charge, conn);

                return charges;
            }
        }

        /// <summary>
        /// The caller must set dataAccess and clientID before calling GetInvoiceReport, because the
        /// method reads both without checks.
        /// </summary>
        private sealed class ClientInvoiceReportQuery
        {
            public RemoteDataAccessSQL dataAccess;
            public Guid clientID;

            internal string GetInvoiceReport(SqlConnection conn)
            {
                string report = "";

                using (SqlCommand cmd = new SqlCommand("GetClientToMPInvoiceReport", conn))
                {
                    dataAccess.CreateParams(cmd, "@ClientID", SqlDbType.UniqueIdentifier, clientID);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    try
                    {
                        // ExecuteScalar returns the first column of the first row. With no rows it
                        // returns null, .ToString() throws, and the catch uses the fallback. A
                        // DBNull value instead yields an empty string and no fallback.
                        report = cmd.ExecuteScalar().ToString();
                    }
                    catch
                    {
                        // fall back to the general invoice report setting
                        string reports = "";
                        // Any exception, including a timeout after CommandTimeOut, lands here and
                        // returns the general invoice report setting through the ref parameter.
                        dataAccess.GetInvoiceReports(ref reports);
                        report = reports;
                    }
                }

                return report;
            }
        }


        /// <summary>
        /// Returns a result whose DisallowedTables lists blocking tables when the delete is
        /// refused. Otherwise Success is true and sync messages are sent as configured.
        /// </summary>
        public async Task<DeleteClientResult> DeleteClientAsync(DeleteClientOptions options)
        {
            var result = new DeleteClientResult();

            // A null options object returns a fresh result untouched, without touching the
            // database.
            if (options == null)
                return result;

            // Rows referring to the client in any of these tables block the whole delete. The
            // names are passed to the check exactly as written here.
            var tablesToCheck = new List<string>()
            {
                "Quotes",
                "ServiceOrders ",
                "ClientsToClients",
                "BrandVersionFilterRulesToClients ",
                "CentralizedProductFilterRulesToClients ",
                "ClientsToPKVendorClients",
                "StockUnits",
                "PKTest",
                "PKTestGroup"
            };

            // A null return counts as "nothing in use": null?.Count > 0 is false, so the delete
            // goes ahead.
            result.DisallowedTables = await CheckForClientTablesIsUseAsync(options.ClientID, tablesToCheck);

            if (result.DisallowedTables?.Count > 0)
            {
                result.Success = false;
                return result;
            }

            // Rows in these tables are removed outright as part of the delete.
            var deleteTables = new List<string>()
            {
                "UsersToClients",
                "ClientsShipAddresses",
                "TwoStepCompany",
                "ClientConfiguratorPreferences",
                "CreditMemos",
                "CustomerPriceItemClients",
                "Favorites",
                "PromotionClientDiscountOverrides",
                "PromotionsToClients",
                "ShippingCalendarAssociation",
                "Templates",
                "UsedClientPONumbers"
            };

            //combine the client association tables with the tables that will be deleted
            List<string> allDeletionTables = _clientAssociationTables.Union(deleteTables).ToList();

            // A missing AppConfig or DataSyncConfiguration yields false. The flag is read once,
            // before any database work.
            bool syncEnabled = AppConfig?.DataSyncConfiguration?.SyncClientDataToERP == true;

            // The lambda may run more than once. resultTables is created inside it, so a retried
            // attempt never reuses IDs recorded by a failed one.
            List<DeleteClientTableResult> tableResults = await m_oRetry.ExecuteWithRetryAsync(async (conn, tran) =>
            {
                string sql;
                SqlCommand cmd;

                List<DeleteClientTableResult> resultTables = new List<DeleteClientTableResult>();

                ///get any parent reference rows that should cascade delete
                //Clients_To_Client
                if (allDeletionTables.Contains("ClientsToClients"))
                {
                    // Selects the links where the client is on either side, parent or child.
                    sql = @"select ParentClientID, ClientID from ClientsToClients where ParentClientID = @ClientID OR ClientID = @ClientID";
                    cmd = new SqlCommand(sql, conn, tran);
                    CreateParams(cmd, "@ClientID", SqlDbType.UniqueIdentifier, options.ClientID);
                    // A set, because every row on the same side gives the same delete, which
                    // needs to run only once.
                    var links = new HashSet<bool>();
                    using (SqlDataReader reader = await cmd.ExecuteReaderAsync())
                    {
                        while (reader.Read())
                        {
                            //ClientID is the resource reference, so remove the qouteId!
                            bool removeRef = reader.GetGuid(reader.GetOrdinal("ClientID")) != options.ClientID;

                            // True means the client is the parent on this row, and false means it
                            // is the child. A row where both columns hold the client gives false.
                            links.Add(removeRef);
                        }
                    }

                    // The set holds at most two values, so this runs at most twice. For example,
                    // rows (parent A, child X) and (parent Y, child A) for client A give {true,
                    // false}. That issues one delete on ParentClientID and one on ClientID.
                    foreach (bool removeRef in links)
                    {
                        string table = "ClientsToClients";
                        // Every row read above has this client on the side that removeRef
                        // names, so refID is this client's own ID.
                        Guid refID = options.ClientID;

                        // removeRef picks the column that holds the client's ID. The table name is
                        // bracketed as an identifier, while the ID goes in as a parameter.
                        sql = String.Format("DELETE FROM {0} WHERE {1} = @refID", string.Format("[{0}]", table),
                            (removeRef) ? "ParentClientID" : "ClientID");

                        cmd = new SqlCommand(sql, conn, tran);
                        CreateParams(cmd, "@refID", SqlDbType.UniqueIdentifier, refID);

                        await cmd.ExecuteNonQueryAsync();
                    }
                }

                // allDeletionTables is walked here, so the tables from _clientAssociationTables
                // are deleted in this loop as well.
                foreach (string table in allDeletionTables)
                {
                    // One result entry is made per table, whether or not any rows are deleted.
                    DeleteClientTableResult tableResult = new DeleteClientTableResult();
                    tableResult.TableName = table;

                    //find those rows that are deleted                           
                    sql = $@"DELETE FROM [{table}] OUTPUT DELETED.* WHERE ClientID = @clientID";

                    // Every table in the list must have a ClientID column, or this statement
                    // fails. OUTPUT DELETED.* returns each removed row so its ID can be read
                    // below.
                    cmd = new SqlCommand(sql, conn, tran);

                    CreateParams(cmd, "@clientID", SqlDbType.UniqueIdentifier, options.ClientID);

                    using (SqlDataReader reader = await cmd.ExecuteReaderAsync())
                    {
                        // The column names come from the OUTPUT result set, which mirrors the
                        // table's own columns.
                        var cols = Enumerable.Range(0, reader.FieldCount).Select(reader.GetName).ToList();

                        // ClientShipAddyID takes priority over PrimaryKeyGuidColumn. If a table
                        // has neither column, no IDs are recorded and its DeletedRecordIDs stays
                        // empty. Either column must hold uniqueidentifier values, or GetGuid
                        // throws.
                        if (cols.Contains("ClientShipAddyID"))
                        {
                            while (reader.Read())
                            {
                                //Get the ClientShipAddyId                                
                                tableResult.DeletedRecordIDs.Add(reader.GetGuid(reader.GetOrdinal("ClientShipAddyID")));
                            }
                        }
                        else // for a new delete table though, we still don't know if it has a PrimaryKeyGuidColumn column, leading to a conversion exception
                            if (cols.Contains("PrimaryKeyGuidColumn"))
                            {
                                while (reader.Read())
                                {
                                    //Get the ClientShipAddyId                                
                                    tableResult.DeletedRecordIDs.Add(reader.GetGuid(reader.GetOrdinal("PrimaryKeyGuidColumn")));
                                }
                            }
                    }

                    // Tables with no matching rows still get an entry here, carrying an empty ID
                    // list.
                    resultTables.Add(tableResult);
                }

                return resultTables;
            });

            // This is reached only if the retried work returned without throwing, so a failure
            // propagates instead of returning Success false.
            result.Success = true;

            if (syncEnabled)
            {
                foreach (var table in tableResults)
                {
                    if (table.DeletedRecordIDs.Count > 0)
                    {
                        // Table names without a case here produce no per-row message. Only
                        // ClientsShipAddresses, ClientsToPayTerms, ClientsToSalesRep and
                        // Discounts2Clients are handled.
                        switch (table.TableName)
                        {
                            case "ClientsShipAddresses":
                                // Sends one delete message for each removed ship address ID.
                                foreach (Guid ID in table.DeletedRecordIDs)
                                    SendClientShipAddressDelete(ID);
                                break;
                            // ClientsToPayTerms, ClientsToSalesRep and Discounts2Clients can only
                            // reach this switch if they are in allDeletionTables, because only that
                            // list builds tableResults.
                            case "ClientsToPayTerms":
                                // The update carries an empty list of current links together with
                                // the IDs just deleted.
                                SendClientsToPayTermsUpdate(options.ClientID, new NameValue.NameGUIDList(), table.DeletedRecordIDs);
                                break;
                            case "ClientsToSalesRep":
                                SendClientToSalesRepUpdate(options.ClientID, new NameValue.NameGUIDList(), table.DeletedRecordIDs);
                                break;
                            case "Discounts2Clients":
                                // Sends one delete message for each removed client–discount pair.
                                foreach (Guid discountID in table.DeletedRecordIDs)
                                    SendDiscounts2ClientsDelete(options.ClientID, discountID);
                                break;
                        }
                    }
                }


                //Send Clients Data -> DELETE
                SendClientDelete(options.ClientID);
            }

            // When sync is enabled, the client delete message above is sent even if no table had
            // rows removed.
            return result;
        }

        /// <summary>
        /// Members are numbered from 0 in the order they are declared, so inserting or reordering
        /// members changes the numeric value of every later step.
        /// </summary>
        private enum LoadAllLinesForQuoteStepCompleted
        {
            None = 0,
            LoadLines,
            LineHashDrawings,
            LineAdditionalDrawings,
            LineAdditionalHashDrawings,
            LineTouchQuoteTabletInformation,
            LineTouchQuoteTakeoffData,
            Linei360LineInformation,
            LineMyBuildLineInformation,
            LineViewInformation,
            LineReorderDetails,
            LineAssociatedProductGroups,
            LoadAllChildLines,
            GetChildLineTablesInUse,
            ChildLineHashDrawings,
            ChildLineDiscounts,
            ChildLinePriceMods,
            ChildLineDiscountCodes,
            ChildLineCustomerPriceMods,
            ChildLineManagedAccessories,
            ChildLineCostMods,
            ChildLineTwoStepCompanyDiscounts,
            ChildLinePromotions,
            ChildLineAppliedCustomerPromotions,
            ChildLinePOLineItems,
            ChildLineProductGroupDates,
            ChildLineAdditionalDrawings,
            ChildLineAdditionalHashDrawings,
            ChildLineEDIString,
            ChildLineSpecialOrderAttachment,
            ChildLineTaxes,
            ChildLineTouchTimes,
            ChildLineWarranties,
            ChildLineInstallationCharges,
            ChildLineInstallationChargeDimensionOverrides,
            ChildLineRetentions,
            ChildLineHeldItems,
            ChildLineStoreTwoStepCustomerPricingInExtraFields,
            LineStockUnitDescriptions,
            ChildLineStockUnitDescriptions
        }
    }
}
