/*
 * Writes client records and their shipping addresses into the local database, inserting or
 * updating one row per object through a DataSet and data adapter. For each client, AddUserClients
 * upserts the Clients row, then passes its addresses to AddClientAddr and its other child
 * collections to further save methods, all on the same connection, and afterwards may refresh the
 * user-to-client links. AddClientAddr first deletes every stored address of the client and then
 * writes each given address back. Each address that has shipping methods goes through
 * AddClientToShippingMethods, which likewise deletes that address's method links before adding
 * them. Empty strings, empty Guids, zero numbers and minimum dates are mostly stored as NULL. The
 * public overload without a connection holds m_oLockObject and opens and closes the connection
 * around the work.
 */
using System.Data.Common;
using ZALDETIA.CommonLibrary;
using System;
using ZALDETIA.IDataAccess;
using System.Net.NetworkInformation;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Globalization;
using System.Data.SqlClient;
using ZALDETIA.StockUnitDataAccess;
using System.Security.Cryptography.X509Certificates;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region Public Client Functions


        /// <summary>
        /// Upserts each client in the list through the given open connection and then saves its
        /// child data. It returns true whenever no exception escapes, so failures surface as
        /// exceptions rather than as a false result. Clients are handled one at a time, so an
        /// exception partway through leaves the later clients unprocessed.
        /// </summary>
        public bool AddUserClients(ZALDETIA.CommonLibrary.ClientsList alClients, Guid UserID, bool DeleteAllUserToClientEntries, DbConnection Connection)
        {
            // Set afresh for each client from whether its row was found; it decides between
            // Rows.Add and an in-place update of the loaded row.
            bool bUpdate = false;
            // The invariant culture makes numeric strings parse with '.' as the decimal separator
            // whatever the machine locale, so "12.5" becomes 12.5.
            IFormatProvider format = CultureInfo.InvariantCulture;
            // A null list makes foreach throw before any row is written.
            foreach (ZALDETIA.CommonLibrary.Clients c in (List<ZALDETIA.CommonLibrary.Clients>)alClients)
            {
                // Selects at most the row with this client's key; the same query supplies the
                // column schema the adapter uses when the row has to be inserted.
                string sSQL = "Select * from clients where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, c.ClientID);
                DbCommand dbCmdSel = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
                dbCmdSel.CommandType = CommandType.Text;
                using (DbDataAdapter d = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmdSel))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, d);
                    // AddWithKey brings the table's primary key into the DataTable along with its
                    // columns, so the loaded row can be matched when Update writes it back.
                    d.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    DataSet dSet = new DataSet();
                    // The DataSet is new, so Tables[0] below is the "Clients" table filled here.
                    d.Fill(dSet, "Clients");

                    DataRow dRow;

                    // A found row is edited in place and Update issues an UPDATE. Otherwise a new
                    // detached row is filled and only added to the table at the end, so Update
                    // issues an INSERT.
                    if (dSet.Tables[0].Rows.Count > 0)
                    {
                        dRow = dSet.Tables[0].Rows[0];
                        bUpdate = true;
                    }
                    else
                    {
                        dRow = dSet.Tables[0].NewRow();
                        bUpdate = false;
                    }

                    // ClientID is written even on update; on a found row it equals the key already
                    // there.
                    dRow["ClientID"] = c.ClientID;
                    dRow["ClientName"] = c.ClientName;
                    // From here on, each empty text field is stored as NULL rather than an empty
                    // string. These first fields are read without a null check, so a null value
                    // throws NullReferenceException outside the try block and ends the call.
                    if (c.BillName.Length > 0)
                        dRow["BillName"] = c.BillName;
                    else
                        dRow["BillName"] = DBNull.Value;

                    if (c.BillTo.Length > 0)
                        dRow["BillTo"] = c.BillTo;
                    else
                        dRow["BillTo"] = DBNull.Value;

                    if (c.BillAddress1.Length > 0)
                        dRow["BillAddress1"] = c.BillAddress1;
                    else
                        dRow["BillAddress1"] = DBNull.Value;

                    if (c.BillAddress2.Length > 0)
                        dRow["BillAddress2"] = c.BillAddress2;
                    else
                        dRow["BillAddress2"] = DBNull.Value;


                    if (c.BillAddress3.Length > 0)
                        dRow["BillAddress3"] = c.BillAddress3;
                    else
                        dRow["BillAddress3"] = DBNull.Value;

                    if (c.BillCity.Length > 0)
                        dRow["BillCity"] = c.BillCity;
                    else
                        dRow["BillCity"] = DBNull.Value;

                    if (c.BillState.Length > 0)
                        dRow["BillState"] = c.BillState;
                    else
                        dRow["BillState"] = DBNull.Value;

                    if (c.BillZip.Length > 0)
                        dRow["BillZip"] = c.BillZip;
                    else
                        dRow["BillZip"] = DBNull.Value;
                    if (c.BillPhone.Length > 0)
                        dRow["BillPhone"] = c.BillPhone;
                    else
                        dRow["BillPhone"] = DBNull.Value;

                    if (c.BillMobilePhone.Length > 0)
                        dRow["BillMobilePhone"] = c.BillMobilePhone;
                    else
                        dRow["BillMobilePhone"] = DBNull.Value;

                    if (c.BillFax.Length > 0)
                        dRow["BillFax"] = c.BillFax;
                    else
                        dRow["BillFax"] = DBNull.Value;

                    if (c.IntegrationID.Length > 0)
                        dRow["IntegrationID"] = c.IntegrationID;
                    else
                        dRow["IntegrationID"] = DBNull.Value;

                    // IntegrationID2 and most text fields after it are null-checked, so both null
                    // and empty map to NULL.
                    if (c.IntegrationID2 != null && c.IntegrationID2.Length > 0)
                        dRow["IntegrationID2"] = c.IntegrationID2;
                    else
                        dRow["IntegrationID2"] = DBNull.Value;

                    if (c.IntegrationID3 != null && c.IntegrationID3.Length > 0)
                        dRow["IntegrationID3"] = c.IntegrationID3;
                    else
                        dRow["IntegrationID3"] = DBNull.Value;

                    if (c.ExtraData.Length > 0)
                        dRow["ExtraData"] = c.ExtraData;
                    else
                        dRow["ExtraData"] = DBNull.Value;

                    if (c.Comment.Length > 0)
                        dRow["Comment"] = c.Comment;
                    else
                        dRow["Comment"] = DBNull.Value;

                    // Markup limits arrive as strings and are parsed to float: "15" becomes 15.0f,
                    // and null or "" becomes NULL. A string that does not parse throws
                    // FormatException, which is outside the try block and leaves the method.
                    if (c.MinMarkupPct != null && c.MinMarkupPct.Length > 0)
                        dRow["MinMarkupPct"] = System.Single.Parse(c.MinMarkupPct, format);
                    else
                        dRow["MinMarkupPct"] = DBNull.Value;

                    if (c.MaxMarkupPct != null && c.MaxMarkupPct.Length > 0)
                        dRow["MaxMarkupPct"] = System.Single.Parse(c.MaxMarkupPct, format);
                    else
                        dRow["MaxMarkupPct"] = DBNull.Value;

                    if (c.MinMarkupAmt != null && c.MinMarkupAmt.Length > 0)
                        dRow["MinMarkupAmt"] = System.Single.Parse(c.MinMarkupAmt, format);
                    else
                        dRow["MinMarkupAmt"] = DBNull.Value;

                    if (c.MaxMarkupAmt != null && c.MaxMarkupAmt.Length > 0)
                        dRow["MaxMarkupAmt"] = System.Single.Parse(c.MaxMarkupAmt, format);
                    else
                        dRow["MaxMarkupAmt"] = DBNull.Value;


                    // Tax rates are parsed as double with the same invariant format, so "7.25" is
                    // stored as 7.25.
                    if (c.Tax1 != null && c.Tax1.Length > 0)
                        dRow["Tax1"] = System.Double.Parse(c.Tax1, format);
                    else
                        dRow["Tax1"] = DBNull.Value;

                    if (c.Tax2 != null && c.Tax2.Length > 0)
                        dRow["Tax2"] = System.Double.Parse(c.Tax2, format);
                    else
                        dRow["Tax2"] = DBNull.Value;

                    if (c.TaxID != null && c.TaxID.Length > 0)
                        dRow["TaxID"] = c.TaxID;
                    else
                        dRow["TaxID"] = DBNull.Value;

                    if (c.SecurityXML != null && c.SecurityXML.Length > 0)
                        dRow["clientSecurityXML"] = c.SecurityXML;
                    else
                        dRow["clientSecurityXML"] = DBNull.Value;

                    if (c.ClientTerms != null && c.ClientTerms.Length > 0)
                        dRow["ClientTerms"] = c.ClientTerms;
                    else
                        dRow["ClientTerms"] = DBNull.Value;

                    // These four columns take the value as given, with no NULL mapping; CreditHold
                    // is converted to an integer first.
                    dRow["CreditHold"] = Convert.ToInt32(c.CreditHold);
                    dRow["CreditLimit"] = c.CreditLimit;
                    dRow["HasCreditLimit"] = c.HasCreditLimit;
                    dRow["ProductionPriority"] = c.ProductionPriority;

                    // Assignments inside this block stop at the first one that throws, for example
                    // a column name absent from the loaded schema, which raises ArgumentException.
                    // The empty catch swallows it, so the remaining columns in the block keep
                    // their previous values on an update or stay unset on an insert, and the row
                    // is still saved below.
                    try
                    {
                        if (c.BillCounty != null && c.BillCounty.Length > 0)
                            dRow["BillCounty"] = c.BillCounty;
                        else
                            dRow["BillCounty"] = DBNull.Value;

                        dRow["TaxExempt"] = Convert.ToInt32(c.TaxExempt);

                        // An empty Guid means no default sales rep and becomes NULL;
                        // DefaultShipAddressID follows the same rule.
                        if (c.DefaultSalesRep != Guid.Empty)
                            dRow["DefaultSalesRep"] = c.DefaultSalesRep;
                        else
                            dRow["DefaultSalesRep"] = DBNull.Value;

                        dRow["FulfillmentType"] = c.FulfillmentType;

                        if (c.BillCountry != null && c.BillCountry.Length > 0)
                            dRow["BillCountry"] = c.BillCountry;
                        else
                            dRow["BillCountry"] = DBNull.Value;

                        if (c.ContactName != null && c.ContactName.Length > 0)
                            dRow["ContactName"] = c.ContactName;
                        else
                            dRow["ContactName"] = DBNull.Value;

                        dRow["Status"] = c.Status;

                        if (c.DefaultShipAddressID != Guid.Empty)
                            dRow["DefaultShipAddressID"] = c.DefaultShipAddressID;
                        else
                            dRow["DefaultShipAddressID"] = DBNull.Value;

                        if (c.RouteCode != null && c.RouteCode.Length > 0)
                            dRow["RouteCode"] = c.RouteCode;
                        else
                            dRow["RouteCode"] = DBNull.Value;

                        if (c.DropNumber != null && c.DropNumber.Length > 0)
                            dRow["DropNumber"] = c.DropNumber;
                        else
                            dRow["DropNumber"] = DBNull.Value;

                        if (c.ShipZone != null && c.ShipZone.Length > 0)
                            dRow["ShipZone"] = c.ShipZone;
                        else
                            dRow["ShipZone"] = DBNull.Value;

                        dRow["NeedsAttention"] = c.NeedsAttention;

                        dRow["OrderAckType"] = c.OrderAckType;
                        dRow["MarkupType"] = c.markupType;
                        // CurrencyCode is stored as its string form via ToString.
                        dRow["CurrencyCode"] = c.CurrencyCode.ToString();

                        // Fills ExtraField1 through ExtraFieldN from ExtraFields[0] through
                        // ExtraFields[N-1], where N is NumberOfExtraFields; with N = 3,
                        // ExtraFields[2] goes to ExtraField3. An array shorter than N throws
                        // IndexOutOfRangeException, which the catch below absorbs, skipping every
                        // column after this loop.
                        for (int i = 1; i <= NumberOfExtraFields; i++)
                        {
                            string s = c.ExtraFields[i - 1];
                            string fieldName = "ExtraField" + i.ToString();
                            if (string.IsNullOrEmpty(s))
                            {
                                dRow[fieldName] = DBNull.Value;
                            }
                            else
                            {
                                dRow[fieldName] = s;
                            }
                        }

                        if (c.ExtraFieldLarge != null && c.ExtraFieldLarge.Length > 0)
                            dRow["ExtraFieldLarge"] = c.ExtraFieldLarge;
                        else
                            dRow["ExtraFieldLarge"] = DBNull.Value;

                        // ClientTaxCodeID, Freight, CustomUpcharge and the like are written as
                        // given, so a zero stays zero here instead of becoming NULL.
                        dRow["ClientTaxCodeID"] = c.ClientTaxCodeID;

                        if (c.ProposalTermsConditions != null && c.ProposalTermsConditions.Length > 0)
                            dRow["ProposalTermsConditions"] = c.ProposalTermsConditions;
                        else
                            dRow["ProposalTermsConditions"] = DBNull.Value;

                        if (c.ContractTermsConditions != null && c.ContractTermsConditions.Length > 0)
                            dRow["ContractTermsConditions"] = c.ContractTermsConditions;
                        else
                            dRow["ContractTermsConditions"] = DBNull.Value;

                        if (c.ManufacturerWarranty != null && c.ManufacturerWarranty.Length > 0)
                            dRow["ManufacturerWarranty"] = c.ManufacturerWarranty;
                        else
                            dRow["ManufacturerWarranty"] = DBNull.Value;

                        if (c.ClientWarranty != null && c.ClientWarranty.Length > 0)
                            dRow["ClientWarranty"] = c.ClientWarranty;
                        else
                            dRow["ClientWarranty"] = DBNull.Value;

                        dRow["Freight"] = c.Freight;
                        // PORequired and Installation are stored in their byte form through
                        // Convert.ToByte.
                        dRow["PORequired"] = Convert.ToByte(c.PORequired);
                        dRow["Installation"] = Convert.ToByte(c.Installation);
                        dRow["CustomUpcharge"] = c.CustomUpcharge;
                        
                        // DateTime.MinValue stands for no date and is stored as NULL;
                        // LastPricingUpdate follows the same rule.
                        if (c.FENMEROExternalClientSearchUpdate != DateTime.MinValue)
                            dRow["FENMEROExternalClientSearchUpdate"] = c.FENMEROExternalClientSearchUpdate;
                        else
                            dRow["FENMEROExternalClientSearchUpdate"] = DBNull.Value;

                        // Convert.ToInt16 stores DealerClientType in its 16-bit integer form.
                        dRow["DealerClientType"] = Convert.ToInt16(c.DealerClientType);

                        // A zero CurrencyID or SalesTerritoryID is stored as NULL instead of 0.
                        if (c.CurrencyID != 0)
                            dRow["CurrencyID"] = c.CurrencyID;
                        else
                            dRow["CurrencyID"] = DBNull.Value;

                        if (c.SalesTerritoryID != 0)
                            dRow["SalesTerritoryID"] = c.SalesTerritoryID;
                        else
                            dRow["SalesTerritoryID"] = DBNull.Value;

                        // False is written as NULL rather than 0, so a reader must treat NULL as
                        // false; RequiresRetention and RequireQuoteVerification follow the same
                        // rule.
                        if (c.UseCustomerListPriceCodes)
                            dRow["UseCustomerListPriceCodes"] = Convert.ToByte(c.UseCustomerListPriceCodes);
                        else
                            dRow["UseCustomerListPriceCodes"] = DBNull.Value;
                        if (c.Email != null && c.Email.Length > 0)
                            dRow["Email"] = c.Email;
                        else
                            dRow["Email"] = DBNull.Value;

                        if (c.LastPricingUpdate == DateTime.MinValue)
                            dRow["LastPricingUpdate"] = DBNull.Value;
                        else
                            dRow["LastPricingUpdate"] = c.LastPricingUpdate;

                        // The column name carries a Pct suffix that the property lacks; the value
                        // is stored as given.
                        dRow["QuoteClientMarkupSetupChargePct"] = c.QuoteClientMarkupSetupCharge;

                        // The enum's default value, the one equal to zero, is stored as NULL; any
                        // other value is stored as its integer.
                        if (c.ReleaseScreensOption == default(ReleaseScreensOption))
                            dRow["ReleaseScreensOption"] = DBNull.Value;
                        else
                            dRow["ReleaseScreensOption"] = Convert.ToInt32(c.ReleaseScreensOption);

                        // A zero credit balance is stored as NULL, so zero and no balance look the
                        // same in the table.
                        if (c.CreditBalance == 0)
                            dRow["CreditBalance"] = DBNull.Value;
                        else
                            dRow["CreditBalance"] = c.CreditBalance;

                        if (c.RequiresRetention)
                            dRow["RequiresRetention"] = c.RequiresRetention;
                        else
                            dRow["RequiresRetention"] = DBNull.Value;

                        // Only positive values are kept here and for RetentionBillDateTimespan;
                        // zero or negative values become NULL.
                        if (c.DefaultRetentionPct > 0)
                            dRow["DefaultRetentionPct"] = c.DefaultRetentionPct;
                        else
                            dRow["DefaultRetentionPct"] = DBNull.Value;

                        if (c.DefaultHeldItemDeliveryMethod != default(ZALDETIA.CommonLibrary.HeldItemDeliveryMethods))
                            dRow["DefaultHeldItemDeliveryMethod"] = Convert.ToInt32(c.DefaultHeldItemDeliveryMethod);
                        else
                            dRow["DefaultHeldItemDeliveryMethod"] = DBNull.Value;

                        if (c.RetentionBillDateTimespan > 0)
                            dRow["RetentionBillDateTimespan"] = c.RetentionBillDateTimespan;
                        else
                            dRow["RetentionBillDateTimespan"] = DBNull.Value;

                        if (c.RequireQuoteVerification)
                            dRow["RequireQuoteVerification"] = c.RequireQuoteVerification;
                        else
                            dRow["RequireQuoteVerification"] = DBNull.Value;

                        if (c.OrderIntegrationAssembly != null && c.OrderIntegrationAssembly.Length > 0)
                            dRow["OrderIntegrationAssembly"] = c.OrderIntegrationAssembly;
                        else
                            dRow["OrderIntegrationAssembly"] = DBNull.Value;

                        if (c.OrderIntegrationCaption != null && c.OrderIntegrationCaption.Length > 0)
                            dRow["OrderIntegrationCaption"] = c.OrderIntegrationCaption;
                        else
                            dRow["OrderIntegrationCaption"] = DBNull.Value;

                        if (c.OrderIntegrationClass != null && c.OrderIntegrationClass.Length > 0)
                            dRow["OrderIntegrationClass"] = c.OrderIntegrationClass;
                        else
                            dRow["OrderIntegrationClass"] = DBNull.Value;

                        dRow["TwoStep"] = c.TwoStep;

                        // IsNullOrEmpty gives the same null-or-empty test as the explicit checks
                        // above.
                        if (!string.IsNullOrEmpty(c.RetailExtendedWarranty))
                            dRow["RetailExtendedWarranty"] = c.RetailExtendedWarranty;
                        else
                            dRow["RetailExtendedWarranty"] = DBNull.Value;

                        dRow["EligibleForExtendedWarranty"] = c.EligibleForExtendedWarranty;
                    }
                    catch (Exception) { }

                    // A new row joins the table only now, after all its columns are set; an
                    // existing row is already in the table and is only marked modified.
                    if (!bUpdate)
                    {
                        dSet.Tables[0].Rows.Add(dRow);
                    }
                    // Update sends the single INSERT or UPDATE for this client before any of its
                    // child data is saved.
                    d.Update(dSet, "Clients");
                }

                // Child collections are saved after the client row, each keyed by the client's ID
                // and on the same connection; AddClientAddr replaces all of the client's
                // addresses.
                AddClientAddr(c.ClientAddr, c.ClientID, Connection);
                AddClientsToClients(c.ClientID, c.ChildClientIDs, Connection);
                AddClientsToBrands(c.ClientID, c.BrandIDs, Connection);
                AddClientsToWarranties(c.ClientID, c.WarrantyIDs, Connection);
                SaveClientPreferences(c.ClientID, c.Preferences, Connection);
                // Passes true as the last argument here, while AddClientAddr passes false when
                // saving an address's contacts.
                SaveClientContacts(c.ClientID, c.ClientContacts, Connection, true);
                SaveClientPKVendorMappings(c.ClientID, c.PKVendorMappings, Connection);
                SaveClientToClientGroupings(c.ClientID, c.ClientGroupings, Connection);
            }

            // An empty UserID skips the user-to-client links; DeleteAllUserToClientEntries only
            // matters in that call.
            if (UserID != System.Guid.Empty)
            {
                UpdateUserToClients(alClients, UserID, Connection, DeleteAllUserToClientEntries);
            }

            // Reached only when no exception escaped, and then the result is always true.
            return true;
        }

        /// <summary>
        /// Takes m_oLockObject, opens a connection with GetDBConnection and runs the connection
        /// overload, so callers that lock the same object write clients one at a time.
        /// </summary>
        public bool AddUserClients(ZALDETIA.CommonLibrary.ClientsList alClients, Guid UserID, bool DeleteAllUserToClientEntries)
        {
            lock (m_oLockObject)
            {
                DbConnection conn = GetDBConnection();
                bool isUserClientsAdded = false;
                try
                {
                    isUserClientsAdded = AddUserClients(alClients, UserID, DeleteAllUserToClientEntries, conn);
                }
                finally
                {
                    // The finally closes the connection even when the save throws; the exception
                    // still reaches the caller, and isUserClientsAdded is then not returned.
                    CloseDBConnection(conn);
                }

                return isUserClientsAdded;
            }
        }


        /// <summary>
        /// Replaces the shipping-method links of one ship address: all existing links for
        /// ClientShipID are deleted, then one row is written per method in the list.
        /// </summary>
        private void AddClientToShippingMethods(ZALDETIA.CommonLibrary.ClientShippingMethodsList alShippingMethods, Guid ClientShipID, DbConnection pplusConn)
        {
            string sSQL;
            DbCommand dbCmdSel;
            bool bUpdate = false;
            // The delete runs first so that methods dropped from the list also disappear from the
            // table.
            DeleteClientToShippingMethods(ClientShipID, pplusConn);
            foreach (ZALDETIA.CommonLibrary.ClientShippingMethods c in (List<ZALDETIA.CommonLibrary.ClientShippingMethods>)alShippingMethods)
            {
                // The select filters on Guid.Empty, not on ClientShipID, and gives the adapter the
                // table's columns. If it returns a row, that row is overwritten; otherwise a new
                // row is added.
                sSQL = "Select * from ClientShippingAddrToShipMethod where ClientShipAddrID = '" + Guid.Empty.ToString() + "'";
                dbCmdSel = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                dbCmdSel.CommandType = CommandType.Text;
                using (DbDataAdapter d = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmdSel))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, d);
                    d.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    DataSet dSet = new DataSet();
                    d.Fill(dSet, "ClientShippingAddrToShipMethod");

                    DataRow dRow;

                    if (dSet.Tables[0].Rows.Count > 0)
                    {
                        dRow = dSet.Tables[0].Rows[0];
                        bUpdate = true;
                    }
                    else
                    {
                        dRow = dSet.Tables[0].NewRow();
                        bUpdate = false;
                    }

                    // Each row links the method to ClientShipID, whatever address ID the loaded
                    // row held before.
                    dRow["ShippingMethodID"] = c.ShippingMethodID;
                    dRow["ClientShipAddrID"] = ClientShipID;
                    // A DefaultFOB of 0 or more is stored; -1 or any lower value means none and
                    // becomes NULL, so 0 is a real value here.
                    if (c.DefaultFOB > -1)
                        dRow["defaultfob"] = c.DefaultFOB;
                    else
                        dRow["defaultfob"] = DBNull.Value;

                    if (!bUpdate)
                    {
                        dSet.Tables[0].Rows.Add(dRow);
                    }
                    d.Update(dSet, "ClientShippingAddrToShipMethod");
                }
            }
        }

        /// <summary>
        /// Removes every method link for the ship address; it runs before the links are rewritten.
        /// </summary>
        private void DeleteClientToShippingMethods(Guid ClientShipID, DbConnection pplusConn)
        {
            DbCommand dbCmdDelClient = DBFactory.GetCommand(m_eCenterpointDBType, "delete from ClientShippingAddrToShipMethod where ClientShipAddrID = '" + ClientShipID.ToString() + "'", pplusConn);
            dbCmdDelClient.ExecuteNonQuery();
        }


        /// <summary>
        /// Replaces a client's ship addresses with the given list. All stored addresses of ClientID
        /// are deleted, then each entry is upserted by its own ID together with its shipping
        /// methods, contacts and vendor mappings. The lock is on the same object as the public
        /// AddUserClients, and C# locks are reentrant for the thread that holds them, so calling
        /// this from inside that lock does not block.
        /// </summary>
        private void AddClientAddr(ZALDETIA.CommonLibrary.ClientAddressList alClients, Guid ClientID, DbConnection pplusConn)
        {
            lock (m_oLockObject)
            {
                string sSQL;
                DbCommand dbCmdSel;
                bool bUpdate = false;
                // After this delete, a select by address ID finds a row only if that ID is stored
                // under a different client, so addresses of this client take the insert path.
                DeleteClientAddr(ClientID, pplusConn);
                IFormatProvider format = CultureInfo.InvariantCulture;
                // bUpdate is assigned in every iteration before use, so its value never carries
                // over from one address to the next.
                foreach (ZALDETIA.CommonLibrary.ClientAddress c in (List<ZALDETIA.CommonLibrary.ClientAddress>)alClients)
                {
                    sSQL = "Select * from ClientsShipAddresses where ID = '" + c.ID.ToString() + "'";
                    dbCmdSel = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                    dbCmdSel.CommandType = CommandType.Text;
                    using (DbDataAdapter d = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmdSel))
                    {
                        DBFactory.BuildCommand(m_eCenterpointDBType, d);
                        d.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        DataSet dSet = new DataSet();
                        d.Fill(dSet, "ClientsShipAddresses");

                        DataRow dRow;

                        if (dSet.Tables[0].Rows.Count > 0)
                        {
                            dRow = dSet.Tables[0].Rows[0];

                            bUpdate = true;
                        }
                        else
                        {
                            dRow = dSet.Tables[0].NewRow();
                            bUpdate = false;
                        }

                        dRow["ID"] = c.ID;
                        // ClientID comes from the address object, not from the ClientID argument
                        // used for the delete.
                        dRow["ClientID"] = c.ClientID;

                        // Name through ShipZone, apart from Tax1, Tax2 and TaxID, are read without
                        // null checks; a null value throws NullReferenceException outside the try
                        // block.
                        if (c.Name.Length > 0)
                            dRow["Name"] = c.Name;
                        else
                            dRow["Name"] = DBNull.Value;

                        if (c.Address1.Length > 0)
                            dRow["Address1"] = c.Address1;
                        else
                            dRow["Address1"] = DBNull.Value;

                        if (c.Address2.Length > 0)
                            dRow["Address2"] = c.Address2;
                        else
                            dRow["Address2"] = DBNull.Value;

                        if (c.Address3.Length > 0)
                            dRow["Address3"] = c.Address3;
                        else
                            dRow["Address3"] = DBNull.Value;

                        if (c.City.Length > 0)
                            dRow["City"] = c.City;
                        else
                            dRow["City"] = DBNull.Value;

                        if (c.County.Length > 0)
                            dRow["County"] = c.County;
                        else
                            dRow["County"] = DBNull.Value;

                        if (c.State.Length > 0)
                            dRow["State"] = c.State;
                        else
                            dRow["State"] = DBNull.Value;

                        if (c.Zip.Length > 0)
                            dRow["Zip"] = c.Zip;
                        else
                            dRow["Zip"] = DBNull.Value;

                        if (c.Phone.Length > 0)
                            dRow["Phone"] = c.Phone;
                        else
                            dRow["Phone"] = DBNull.Value;

                        if (c.MobilePhone.Length > 0)
                            dRow["MobilePhone"] = c.MobilePhone;
                        else
                            dRow["MobilePhone"] = DBNull.Value;

                        if (c.Fax.Length > 0)
                            dRow["Fax"] = c.Fax;
                        else
                            dRow["Fax"] = DBNull.Value;

                        // Tax rates are parsed as double under the invariant culture; a
                        // non-numeric string throws FormatException and leaves the method.
                        if (c.Tax1 != null && c.Tax1.Length > 0)
                            dRow["Tax1"] = System.Double.Parse(c.Tax1, format);
                        else
                            dRow["Tax1"] = DBNull.Value;

                        if (c.Tax2 != null && c.Tax2.Length > 0)
                            dRow["Tax2"] = System.Double.Parse(c.Tax2, format);
                        else
                            dRow["Tax2"] = DBNull.Value;

                        if (c.TaxID != null && c.TaxID.Length > 0)
                            dRow["TaxID"] = c.TaxID;
                        else
                            dRow["TaxID"] = DBNull.Value;

                        // This table's column is spelled IntergrationID, while the Clients table
                        // uses IntegrationID.
                        if (c.IntegrationID.Length > 0)
                            dRow["IntergrationID"] = c.IntegrationID;
                        else
                            dRow["IntergrationID"] = DBNull.Value;

                        if (c.ExtraData.Length > 0)
                            dRow["ExtraData"] = c.ExtraData;
                        else
                            dRow["ExtraData"] = DBNull.Value;

                        if (c.Comment.Length > 0)
                            dRow["Comment"] = c.Comment;
                        else
                            dRow["Comment"] = DBNull.Value;

                        if (c.ShipZone.Length > 0)
                            dRow["ShipZone"] = c.ShipZone;
                        else
                            dRow["ShipZone"] = DBNull.Value;
                        // ShipLeadTime is stored as given, with no NULL mapping.
                        dRow["ShipLeadTime"] = c.ShipLeadTime;
                        try
                        {
                            if (c.Country != null && c.Country.Length > 0)
                                dRow["Country"] = c.Country;
                            else
                                dRow["Country"] = DBNull.Value;

                            if (c.ContactName != null && c.ContactName.Length > 0)
                                dRow["ContactName"] = c.ContactName;
                            else
                                dRow["ContactName"] = DBNull.Value;

                            if (c.RouteCode != null && c.RouteCode.Length > 0)
                                dRow["RouteCode"] = c.RouteCode;
                            else
                                dRow["RouteCode"] = DBNull.Value;

                            if (c.DropNumber != null && c.DropNumber.Length > 0)
                                dRow["DropNumber"] = c.DropNumber;
                            else
                                dRow["DropNumber"] = DBNull.Value;

                            dRow["Status"] = c.Status;
                            dRow["ShipMonday"] = c.ShipMonday;
                            dRow["ShipTuesday"] = c.ShipTuesday;
                            dRow["ShipWenesday"] = c.ShipWenesday;
                            dRow["ShipThursday"] = c.ShipThursday;
                            dRow["ShipFriday"] = c.ShipFriday;
                            dRow["ShipSaturday"] = c.ShipSaturday;
                            dRow["ShipSunday"] = c.ShipSunday;
                            dRow["ClientTaxCodeID"] = c.ClientTaxCodeID;
                            dRow["DefaultShipAddress"] = c.DefaultShipAddress;

                            // Unlike most columns, an empty Guid here and in the next two checks
                            // leaves the column untouched: an updated row keeps its old value and
                            // a new row keeps its unset value.
                            if (c.TerritoryID != System.Guid.Empty)
                                dRow["TerritoryID"] = c.TerritoryID;

                            if (c.ShippingBranchID != System.Guid.Empty)
                                dRow["ShippingBranchID"] = c.ShippingBranchID;
                            if (c.ShippingMethodID != System.Guid.Empty)
                                dRow["DefaultShippingMethodID"] = c.ShippingMethodID;

                            // Shipping-method links are written through pplusConn at this point,
                            // before the address row itself is inserted or updated below; an
                            // exception from that call is also swallowed by the catch.
                            if (c.alClientShippingMethodsList.Count > 0)
                                AddClientToShippingMethods(c.alClientShippingMethodsList, c.ID, pplusConn);


                            if (c.ExtraField1 != null && c.ExtraField1.Length > 0)
                                dRow["ExtraField1"] = c.ExtraField1;
                            else
                                dRow["ExtraField1"] = DBNull.Value;

                            if (c.ExtraField2 != null && c.ExtraField2.Length > 0)
                                dRow["ExtraField2"] = c.ExtraField2;
                            else
                                dRow["ExtraField2"] = DBNull.Value;

                            if (c.ExtraField3 != null && c.ExtraField3.Length > 0)
                                dRow["ExtraField3"] = c.ExtraField3;
                            else
                                dRow["ExtraField3"] = DBNull.Value;

                            if (c.ExtraField4 != null && c.ExtraField4.Length > 0)
                                dRow["ExtraField4"] = c.ExtraField4;
                            else
                                dRow["ExtraField4"] = DBNull.Value;

                            if (c.ExtraField5 != null && c.ExtraField5.Length > 0)
                                dRow["ExtraField5"] = c.ExtraField5;
                            else
                                dRow["ExtraField5"] = DBNull.Value;

                            // An empty PayTermsID becomes NULL, unlike the three Guid columns
                            // above.
                            if (c.PayTermsID != System.Guid.Empty)
                                dRow["PayTermsID"] = c.PayTermsID;
                            else
                                dRow["PayTermsID"] = DBNull.Value;

                            // PriceAdjustmentPct and TwoStep are stored as given.
                            dRow["PriceAdjustmentPct"] = c.PriceAdjustmentPct;
                            dRow["TwoStep"] = c.TwoStep;
                            if (!string.IsNullOrEmpty(c.Email))
                                dRow["Email"] = c.Email;
                            else
                                dRow["Email"] = DBNull.Value;
                        }
                        catch (Exception)
                        {
                            // optional columns may be missing from older local databases
                        }

                        // Only a new row is added; a found row was changed in place.
                        if (!bUpdate)
                        {
                            dSet.Tables[0].Rows.Add(dRow);
                        }

                        // Writes this address before its contacts and vendor mappings are saved.
                        d.Update(dSet, "ClientsShipAddresses");
                    }
                    // Contacts are saved under the address ID with false as the last argument,
                    // unlike the client-level call, which passes true.
                    SaveClientContacts(c.ID, c.ClientContacts, pplusConn, false);
                    SaveClientShipPKVendorMappings(c.ID, c.PKVendorMappings, pplusConn);
                }
            }
        }

        /// <summary>
        /// Deletes every ship address whose clientid matches, so AddClientAddr rebuilds the
        /// client's addresses from its list alone. Shipping-method links keyed by those addresses
        /// are not touched here.
        /// </summary>
        private void DeleteClientAddr(Guid ClientID, DbConnection pplusConn)
        {
            string sCmd = "delete from ClientsShipAddresses where clientid = '" + ClientID.ToString() + "'";
            DbCommand dbCmdDelClient = DBFactory.GetCommand(m_eCenterpointDBType, sCmd, pplusConn);
            dbCmdDelClient.ExecuteNonQuery();
        }


        #endregion
    }
}
