/*
 * Saves client shipping addresses, their contacts, and per-client and per-ship-address discount
 * overrides to SQL Server. It also reads version records, project question setup and merged
 * security XML. Public methods that touch the database wrap their work in
 * m_oRetry.ExecuteWithRetry, which hands the delegate a connection and, for writes, a transaction.
 * Helpers such as SaveClientContacts, GetClientContacts and LoadAndMergeSecurityXml take that
 * connection and transaction, so their reads and writes join the caller's unit of work. Messages
 * to the ERP are built and sent only after the retry delegate has returned, and only when the
 * matching AppConfig.DataSyncConfiguration flag is set. Several methods also serialize on
 * m_oLockObject.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Security.Cryptography;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <remarks>
    /// Represents the RemoteDataAccessSQL
    /// </remarks>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Public member functions

        #region Save Functions

        /// <summary>
        /// Saves a client shipping address and its contacts inside a retried transaction,
        /// then sends the address to the ERP when client data sync is enabled.
        /// </summary>
        /// <param name="updateClients">A <see cref="ClientShipData"/> containing client info</param>
        public override void SaveClientShipping(ClientShipData updateClients)
        {
            // Declared outside the delegate so the contact lists gathered inside the transaction
            // can still be read after ExecuteWithRetry returns. deletedContacts is filled whenever
            // the delegate runs. savedContacts stays null unless ERP client sync is on.
            ClientContactList deletedContacts = null;
            ClientContactList savedContacts = null;
            // Every read and write in this delegate uses the same conn and trans, including the
            // contact save and reload below, so the address and its contacts are stored as one
            // unit.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                SqlDataAdapter myCommand;
                DataSet ds;
                DataRow dr;
                bool dataExists = false;

                // bug 23578. Changed to SqlDataAdapter with SqlConnection connection retry method
                myCommand = new SqlDataAdapter(new SqlCommand("Select * from ClientsShipAddresses where ID = @ID"
                                                              , conn, trans) { CommandTimeout = CommandTimeOut, CommandType = CommandType.Text });
                // ID is the address key, so this select returns at most the one row that decides
                // between editing an existing address and inserting a new one.
                myCommand.SelectCommand.Parameters.AddWithValue("@ID", updateClients.ID);
                ds = new DataSet();
                // The builder attaches to the adapter and derives the INSERT and UPDATE statements
                // from the select. Without it, the Update call further down has no command for
                // changed or added rows.
                SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(myCommand);
                // AddWithKey loads the primary key into the table schema, which the command
                // builder needs to build the WHERE clause of its generated UPDATE.
                myCommand.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                myCommand.Fill(ds, "ClientsShipAddresses");

                // When the row exists it is edited in place and tracked as Modified, so the
                // adapter later issues an UPDATE instead of an INSERT.
                if (ds.Tables[0].Rows.Count > 0)
                {
                    dr = ds.Tables[0].Rows[0];
                    dataExists = true;
                }
                else
                {
                    // A new row stays detached until it is added at the end. Its ID comes from the
                    // caller, so the caller, not the database, chooses the key of a new address.
                    dr = ds.Tables[0].NewRow();
                    dr["ID"] = updateClients.ID;
                    dataExists = false;
                }

                // ClientID is written with no empty check, unlike most of the fields that follow.
                dr["ClientID"] = updateClients.ClientID;

                // Rule used for most text fields: null or zero-length strings are stored as NULL.
                // A whitespace-only value such as " " passes this test and is stored as it is.
                if (updateClients.Name != null && updateClients.Name.Length > 0)
                    dr["Name"] = updateClients.Name;
                else
                    dr["Name"] = DBNull.Value;

                if (updateClients.County != null && updateClients.County.Length > 0)
                    dr["County"] = updateClients.County;
                else
                    dr["County"] = DBNull.Value;

                if (updateClients.Address1 != null && updateClients.Address1.Length > 0)
                    dr["Address1"] = updateClients.Address1;
                else
                    dr["Address1"] = DBNull.Value;

                if (updateClients.Address2 != null && updateClients.Address2.Length > 0)
                    dr["Address2"] = updateClients.Address2;
                else
                    dr["Address2"] = DBNull.Value;

                if (updateClients.Address3 != null && updateClients.Address3.Length > 0)
                    dr["Address3"] = updateClients.Address3;
                else
                    dr["Address3"] = DBNull.Value;

                if (updateClients.City != null && updateClients.City.Length > 0)
                    dr["City"] = updateClients.City;
                else
                    dr["City"] = DBNull.Value;

                if (updateClients.State != null && updateClients.State.Length > 0)
                    dr["State"] = updateClients.State;
                else
                    dr["State"] = DBNull.Value;

                if (updateClients.Zip != null && updateClients.Zip.Length > 0)
                    dr["Zip"] = updateClients.Zip;
                else
                    dr["Zip"] = DBNull.Value;

                if (updateClients.Country != null && updateClients.Country.Length > 0)
                    dr["Country"] = updateClients.Country;
                else
                    dr["Country"] = DBNull.Value;

                if (updateClients.Phone != null && updateClients.Phone.Length > 0)
                    dr["Phone"] = updateClients.Phone;
                else
                    dr["Phone"] = DBNull.Value;

                if (updateClients.MobilePhone != null && updateClients.MobilePhone.Length > 0)
                    dr["MobilePhone"] = updateClients.MobilePhone;
                else
                    dr["MobilePhone"] = DBNull.Value;

                if (updateClients.Fax != null && updateClients.Fax.Length > 0)
                    dr["Fax"] = updateClients.Fax;
                else
                    dr["Fax"] = DBNull.Value;

                if (updateClients.IntegrationID != null && updateClients.IntegrationID.Length > 0)
                    dr["IntegrationID"] = updateClients.IntegrationID;
                else
                    dr["IntegrationID"] = DBNull.Value;

                // -1 is the "no tax" marker. For example, Tax1 = -1 stores NULL, while Tax1 = 0
                // stores 0.
                if (updateClients.Tax1 != -1)
                    dr["Tax1"] = updateClients.Tax1;
                else
                    dr["Tax1"] = DBNull.Value;

                if (updateClients.Tax2 != -1)
                    dr["Tax2"] = updateClients.Tax2;
                else
                    dr["Tax2"] = DBNull.Value;

                if (updateClients.ExtraData != null && updateClients.ExtraData.Length > 0)
                    dr["ExtraData"] = updateClients.ExtraData;
                else
                    dr["ExtraData"] = DBNull.Value;

                if (updateClients.Comment != null && updateClients.Comment.Length > 0)
                    dr["Comment"] = updateClients.Comment;
                else
                    dr["Comment"] = DBNull.Value;

                if (updateClients.ShipZone != null && updateClients.ShipZone.Length > 0)
                    dr["ShipZone"] = updateClients.ShipZone;
                else
                    dr["ShipZone"] = DBNull.Value;

                // Written unconditionally, so a lead time of 0 is stored as 0 rather than NULL.
                dr["ShipLeadTime"] = updateClients.ShipLeadTime;

                // Unlike the fields above, RouteCode is trimmed for the test only. "   " stores
                // NULL, while " R1 " is stored with its spaces intact.
                if (updateClients.RouteCode != null && updateClients.RouteCode.Trim().Length > 0)
                    dr["RouteCode"] = updateClients.RouteCode;
                else
                    dr["RouteCode"] = DBNull.Value;

                if (updateClients.DropNumber != null && updateClients.DropNumber.Trim().Length > 0)
                    dr["DropNumber"] = updateClients.DropNumber;
                else
                    dr["DropNumber"] = DBNull.Value;

                // Guid.Empty means no branch and is stored as NULL rather than as an all-zero
                // identifier.
                if (updateClients.ShippingBranchID != Guid.Empty)
                    dr["ShippingBranchID"] = updateClients.ShippingBranchID;
                else
                    dr["ShippingBranchID"] = DBNull.Value;

                if (updateClients.ShippingMethodID != Guid.Empty)
                    dr["DefaultShippingMethodID"] = updateClients.ShippingMethodID;
                else
                    dr["DefaultShippingMethodID"] = DBNull.Value;

                // Zero or negative tax code IDs are stored as NULL; only positive values reach the
                // column.
                if (updateClients.ClientTaxCodeID > 0)
                    dr["ClientTaxCodeID"] = updateClients.ClientTaxCodeID;
                else
                    dr["ClientTaxCodeID"] = DBNull.Value;

                if (updateClients.ClientTaxCodeID > 0)
                    dr["PriceAdjustmentPct"] = updateClients.PriceAdjustmentFactor;
                else
                    dr["PriceAdjustmentPct"] = DBNull.Value;

                // TwoStep is always written from the input, so an existing flag is overwritten
                // even when the caller did not set it.
                dr["TwoStep"] = updateClients.TwoStep;

                // IsNullOrEmpty gives the same null-or-empty test as the Length checks above.
                if (!string.IsNullOrEmpty(updateClients.Email))
                    dr["Email"] = updateClients.Email;
                else
                    dr["Email"] = DBNull.Value;

                // Bug 20423 - SaveClientShipping failed due to SqlException - This lengthens into five different fields since
                // 3 out of the 5 columns are passing "DBNull.Value" to the SQL database. Fixed by using a for loop to 
                // ExtraField1-4.
                for (int i = 1; i < 5; i++)
                {
                    // Maps ExtraFields[0..3] onto the columns ExtraField1..ExtraField4. For
                    // example, i = 1 reads index 0 into ExtraField1. ExtraFields must therefore
                    // hold at least four entries, or the indexer throws inside the transaction.
                    if (!string.IsNullOrEmpty(updateClients.ExtraFields[i - 1]))
                        dr["ExtraField" + i] = updateClients.ExtraFields[i - 1];
                    else
                        dr["ExtraField" + i] = DBNull.Value;
                }

                // Only a new row is added to the table. An existing row is already tracked and
                // would be rejected as a duplicate if added again.
                if (!dataExists)
                {
                    ds.Tables[0].Rows.Add(dr);
                }

                // bug 23578. Changed to SqlDataAdapter with SqlConnection connection retry method
                myCommand.Update(ds, "ClientsShipAddresses");

                // Save the Contact Information
                deletedContacts = SaveClientContacts(updateClients.ID, updateClients.ClientContacts, conn, false, trans);
                // Reloads the contacts inside the same transaction after saving them, so the ERP
                // later receives the stored state rather than the caller's list. This is skipped
                // when AppConfig is null or client sync is off.
                if ((this.AppConfig != null) && this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
                    savedContacts = GetClientContacts(updateClients.ID, false, conn, trans);

            }); ;

            // Runs after ExecuteWithRetry has returned, so the ERP messages are sent only once the
            // delegate has finished without throwing.
            if (this.AppConfig.DataSyncConfiguration.SyncClientDataToERP)
            {
                // Contact messages need both lists. Deletions are sent before updates, and when
                // savedContacts was never loaded no contact messages go out at all.
                if (deletedContacts != null && savedContacts != null)
                {
                    this.SendClientContactsDelete(deletedContacts, false, updateClients.ID);
                    this.SendClientContactsUpdate(savedContacts, false, updateClients.ID);
                }
                // The address itself is sent whether or not contact messages were sent.
                this.SendClientShipAddressUpdate(updateClients);
            }
        }


        public override void UpdateQuoteDirtyBit(System.Guid QuoteID, LocalQuoteDirtyBit DirtyBit)
        {
            // Not supported by the SQL data access
            throw new NotSupportedException();
        }


        /// <summary>
        /// <para>The Client typically receives a discount or surcharge automatically that is linked directly
        /// to the client.  However, this function can be used to alter that default to, say, change
        /// the % discount from 5% to 10%.</para> 
        /// </summary>
        /// <param name="ClientID">Client to which DiscountID belongs in the Discounts2Clients table</param>
        /// <param name="DiscountID">DiscountID with which the ClientID is associated in the Discounts2Clients table</param>
        /// <param name="Discount">New discounting percentage</param>
        /// <param name = "NewDiscountID"> the new discountID (used when the discount percentage is overriden </param>
        public override void SaveClientDiscount(Guid ClientID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            // The effective-date delete and the discount upsert share one transaction, so
            // replacing a discount either completes fully or leaves both tables unchanged.
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // The effective dates of the old client and discount pair are removed only when
                // the discount is being replaced. When both IDs are equal, only the percentage and
                // preset change and the dates are kept.
                if (DiscountID != NewDiscountID)
                {
                    // This delete removes every effective-date row for the client and the old
                    // discount, not only the latest one.
                    using (SqlCommand command = new SqlCommand(@"DELETE FROM ClientDiscountEffectiveDates WHERE ClientID=@ClientID AND DiscountID=@DiscountID", conn, trans))
                    {
                        command.CommandType = CommandType.Text;
                        command.Parameters.AddWithValue("@ClientID", ClientID);
                        command.Parameters.AddWithValue("@DiscountID", DiscountID);
                        command.ExecuteNonQuery();
                    }
                }

                // The lookup uses the old DiscountID, so an existing link row is reused and given
                // the new discount ID rather than a second link being inserted.
                using (SqlCommand cmd = new SqlCommand("SELECT * FROM Discounts2Clients WHERE ClientID = @ClientID AND DiscountID = @DiscountID", conn, trans))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    cmd.Parameters.AddWithValue("@DiscountID", DiscountID);
                    SqlDataAdapter myCommand = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();

                    // create a dummy insert and update command objects so they don't throw exceptions
                    SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(myCommand);
                    // Key schema is needed so the builder's UPDATE can find the row by its fetched
                    // key, even after DiscountID is changed below.
                    myCommand.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    myCommand.Fill(ds, "Discounts2Clients");

                    bool bFound = false;
                    DataRow dr;
                    // Only the first matching row is used; any further rows for the same pair are
                    // left untouched.
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        dr = ds.Tables[0].Rows[0];
                        bFound = true;
                    }
                    else // add
                        dr = ds.Tables[0].NewRow();

                    // Example: client C, DiscountID A, NewDiscountID B, Discount 10. The row (C,
                    // A) becomes (C, B, 10). If no (C, A) row exists, a new row (C, B, 10) is
                    // inserted instead.
                    dr["ClientID"] = ClientID;
                    dr["DiscountID"] = NewDiscountID;
                    dr["DiscountPercent"] = Discount;

                    // Guid.Empty means no preset and is stored as NULL, which matches the empty
                    // string sent for preset_discount_id in the ERP message.
                    if (PresetID != Guid.Empty)
                        dr["PresetDiscountID"] = PresetID;
                    else
                        dr["PresetDiscountID"] = DBNull.Value;

                    // Add new Rows
                    if (!bFound)
                        ds.Tables[0].Rows.Add(dr);

                    // now update
                    myCommand.Update(ds, "Discounts2Clients");
                }
            });

            // Sent after the transaction has finished. The AppConfig null check keeps this step
            // from running when no configuration is loaded.
            if ((this.AppConfig != null) && (this.AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP))
            {
                // The original DiscountID is sent unless it is empty, in which case NewDiscountID
                // is sent. For example, a first-time override called with DiscountID = Guid.Empty
                // reports NewDiscountID.
                SendClientDiscountUpdate(ClientID, DiscountID != Guid.Empty ? DiscountID : NewDiscountID, PresetID, Discount);
            }
        }

        /// <summary>
        /// Builds the discount-to-client JSON body. Fields this method does not know (type, code,
        /// description, rate, amount type, start and end dates) are sent as empty strings.
        /// </summary>
        private void SendClientDiscountUpdate(Guid clientID, Guid discountID, Guid presetID, float discountPercentage)
        {
            // effective_date takes the local clock at send time, not any date stored with the
            // discount.
            var cddate = new
            {
                client_id = clientID,
                discount_id = discountID,
                discount_type = "",
                code = "",
                description = "",
                rate = "",
                preset_discount_id = presetID != Guid.Empty ? presetID.ToString() : "",
                amount_type = "",
                effective_date = DateTime.Now,
                start_date = "",
                end_date = "",
                discount = discountPercentage
            };

            // Newtonsoft.Json serializes the anonymous object with its property names as the JSON
            // keys, indented for readability.
            string message = Newtonsoft.Json.JsonConvert.SerializeObject(cddate, new Newtonsoft.Json.JsonSerializerSettings { Formatting = Newtonsoft.Json.Formatting.Indented });

            // The message is keyed by the client ID string and posted with the Discounts2Client
            // key type.
            SendUpdateMessage(SeparationMode.ApiMessageKeyType.Discounts2Client, clientID.ToString(), "fenmero/v1/discount2client", message, "POST");
        }


        /// <summary>
        /// <para>The Client typically receives a discount or surcharge automatically that is linked directly
        /// to the shipping address.  However, this function can be used to alter that default to, say, change
        /// the % discount from 5% to 10%.</para>
        /// <para>The ShipID and CompanyID "pair" is typically found in ShipAddrDiscountsLinks, where a default
        /// discount percentage for a shipping exists.  If this default isn't what you want, use this function
        /// to overwrite the behavior in Discounts2ClientShipAddr</para>
        /// </summary>		
        /// <param name="ShipID">Shipping Address primary key</param>
        /// <param name="DiscountID">Discount ID</param>
        /// <param name="Discount">Discount percentage % (5.5, 10, 2.5, etc...)</param>
        /// <param name = "PresetID"> The preset discount ID</param>
        /// <param name = "NewDiscountID" >The discount ID</param>
        public override void SaveClientShipAddrDiscount(Guid ShipID, Guid DiscountID, Guid PresetID, float Discount, Guid NewDiscountID)
        {
            // Same pattern as SaveClientDiscount, applied to ship-address discounts: an optional
            // effective-date cleanup followed by an upsert, both inside one transaction.
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Effective dates for the old ship address and discount pair are deleted only when
                // the discount ID changes.
                if (DiscountID != NewDiscountID)
                {
                    // This table names its address column ClientShipAddrID, whereas the discounts
                    // table queried next uses ClientShipAddressID. The two names are not
                    // interchangeable.
                    using (SqlCommand command = new SqlCommand(@"DELETE FROM ClientShipAddrDiscountEffectiveDates WHERE ClientShipAddrID=@ShipID AND DiscountID=@DiscountID", conn, trans))
                    {
                        command.CommandType = CommandType.Text;
                        command.Parameters.AddWithValue("@ShipID", ShipID);
                        command.Parameters.AddWithValue("@DiscountID", DiscountID);
                        command.ExecuteNonQuery();
                    }
                }
                // Found by the old DiscountID, so an existing row is re-keyed to NewDiscountID
                // rather than a duplicate being added.
                using (SqlCommand cmd = new SqlCommand("SELECT * FROM Discounts2ClientsShipAddresses WHERE ClientShipAddressID=@ShipID AND DiscountID=@DiscountID", conn, trans))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ShipID", ShipID);
                    cmd.Parameters.AddWithValue("@DiscountID", DiscountID);
                    SqlDataAdapter myCommand = new SqlDataAdapter(cmd);
                    DataSet ds = new DataSet();

                    // create a dummy insert and update command objects so they don't throw exceptions
                    SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(myCommand);
                    myCommand.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    // The table name given to Fill must match the name later passed to Update so
                    // the adapter writes back the same table.
                    myCommand.Fill(ds, "Discounts2ClientsShipAddresses");

                    bool bFound = false;
                    DataRow dr;
                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        dr = ds.Tables[0].Rows[0];
                        bFound = true;
                    }
                    else // add
                        dr = ds.Tables[0].NewRow();

                    // Example: ship address S, DiscountID A, NewDiscountID B, Discount 5.5. The
                    // row (S, A) becomes (S, B, 5.5), or (S, B, 5.5) is inserted when no (S, A)
                    // row exists.
                    dr["ClientShipAddressID"] = ShipID;
                    dr["DiscountID"] = NewDiscountID;
                    dr["DiscountPercent"] = Discount;

                    if (PresetID != Guid.Empty)
                        dr["PresetDiscountID"] = PresetID;
                    else
                        dr["PresetDiscountID"] = DBNull.Value;

                    // Add new Rows
                    if (!bFound)
                        ds.Tables[0].Rows.Add(dr);

                    // now update
                    myCommand.Update(ds, "Discounts2ClientsShipAddresses");
                }

            });


            // Sync happens only after the transaction has finished, and only when
            // discounts-and-charges sync is enabled.
            if ((this.AppConfig != null) && (this.AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP))
            {
                //When the preset ID is empty that means that the discount has been overridden for the client or shipping address
                //in which case we send the NewDiscountID as that's the newly created discount ID that's just been overridden
                String sPresetID = PresetID != Guid.Empty ? PresetID.ToString() : "";
                // Same fallback as the client path: an empty DiscountID is replaced by
                // NewDiscountID, and either value is sent as a string.
                String dDiscountID = DiscountID != Guid.Empty ? DiscountID.ToString() : NewDiscountID.ToString();

                // Unlike the client message, this body has no discount type or description fields,
                // and it sends the discount ID as a string rather than a Guid.
                var cddate = new
                {
                    shipping_address_id = ShipID,
                    discount_id = dDiscountID,
                    discount = Discount,
                    preset_discount_id = sPresetID,
                    effective_date = DateTime.Now,
                    start_date = "",
                    end_date = "",
                    code = "",
                    amount_type = "",
                    rate = ""
                };

                string message = Newtonsoft.Json.JsonConvert.SerializeObject(cddate, new Newtonsoft.Json.JsonSerializerSettings { Formatting = Newtonsoft.Json.Formatting.Indented });
                // The message key here is the discount ID string, whereas the client-discount
                // message is keyed by the client ID.
                SendUpdateMessage(ZALDETIA.CommonLibrary.SeparationMode.ApiMessageKeyType.ClientShippingDiscounts, dDiscountID.ToString(), "fenmero/v1/discount2clientsshipaddress", message, "POST");
            }
        }

        /// <summary>
        /// Compares the stored contacts with the caller's list, deletes the ones the caller dropped
        /// and writes the rest, all through the caller's connection and transaction. It returns the
        /// deleted contacts so the caller can report them after commit.
        /// </summary>
        private ClientContactList SaveClientContacts(Guid gClientID, ClientContactList alClientContacts, SqlConnection pplusConn, bool bForClient, SqlTransaction trans)
        {
            // Get the contact in the DataBase, but not in the AlClientContacts
            ClientContactList alDeleteContacts = new ClientContactList();
            // The stored contacts are read inside the same transaction, so any rows this
            // transaction has already written are included in the comparison.
            foreach (ClientContact clDbContact in GetClientContacts(gClientID, bForClient, pplusConn, trans))
            {
                // A stored contact whose ID cannot be found in the incoming list is marked for
                // deletion. For example, stored {1, 2, 3} and incoming {2, 3, 4} deletes 1 and
                // sends 2, 3 and 4 with @Delete false.
                if (alClientContacts[clDbContact.ClientContactID] == null)
                    alDeleteContacts.Add(clDbContact);
            }

            // new support for Unicode in FENMERO Pricing
            System.Data.SqlDbType sqlDbTypeVarChar = WeltaRia.DetermineI18NStatus.GetVarCharType(this.ConnectionString);

            // One command object is reused for every row. Its parameters are declared once, and
            // each loop pass overwrites their values before executing.
            SqlCommand command = new SqlCommand("UpdateClientContact", pplusConn, trans);
            command.CommandTimeout = CommandTimeOut;
            command.CommandType = CommandType.StoredProcedure;
            command.Parameters.Add("@ID", System.Data.SqlDbType.Int);
            command.Parameters.Add("@Name", sqlDbTypeVarChar);
            command.Parameters.Add("@Role", sqlDbTypeVarChar);
            command.Parameters.Add("@Fax", sqlDbTypeVarChar);
            command.Parameters.Add("@Phone", sqlDbTypeVarChar);
            command.Parameters.Add("@MobilePhone", sqlDbTypeVarChar);
            // Email is always VarChar, while the other text parameters use the type chosen for
            // this connection string.
            command.Parameters.Add("@Email", System.Data.SqlDbType.VarChar);
            command.Parameters.Add("@SendAck", System.Data.SqlDbType.Bit);
            command.Parameters.Add("@ClientID", System.Data.SqlDbType.UniqueIdentifier);
            command.Parameters.Add("@Delete", System.Data.SqlDbType.Bit);
            command.Parameters.Add("@ForClient", System.Data.SqlDbType.Bit);
            // @ForClient is set once outside the loops, so every delete and upsert in this call
            // uses the same mode.
            command.Parameters["@ForClient"].Value = bForClient;

            // Check what to Delete
            foreach (ClientContact Delete in alDeleteContacts)
            {
                // Deletions run before upserts, and they pass the stored values of the contact
                // together with @Delete true.
                command.Parameters["@ID"].Value = Delete.ClientContactID;
                command.Parameters["@Name"].Value = Delete.Name;
                command.Parameters["@Role"].Value = Delete.Role;
                command.Parameters["@Fax"].Value = Delete.Fax;
                command.Parameters["@Phone"].Value = Delete.Phone;
                command.Parameters["@MobilePhone"].Value = Delete.MobilePhone;
                command.Parameters["@Email"].Value = Delete.Email;
                command.Parameters["@SendAck"].Value = Delete.SendOrderAckToThisFax;
                command.Parameters["@ClientID"].Value = gClientID;
                command.Parameters["@Delete"].Value = true;

                command.ExecuteNonQuery();
            }

            // Check what to Update and Insert
            foreach (ClientContact clContact in alClientContacts)
            {
                // Every contact in the incoming list is sent with @Delete false, whether or not it
                // already exists in the database.
                command.Parameters["@ID"].Value = clContact.ClientContactID;
                command.Parameters["@Name"].Value = clContact.Name;
                command.Parameters["@Role"].Value = clContact.Role;
                command.Parameters["@Fax"].Value = clContact.Fax;
                command.Parameters["@Phone"].Value = clContact.Phone;
                command.Parameters["@MobilePhone"].Value = clContact.MobilePhone;
                command.Parameters["@Email"].Value = clContact.Email;
                command.Parameters["@SendAck"].Value = clContact.SendOrderAckToThisFax;
                command.Parameters["@ClientID"].Value = gClientID;
                command.Parameters["@Delete"].Value = false;

                command.ExecuteNonQuery();
            }

            // The callers send the deleted and saved contacts to the ERP after their transaction commits.
            return alDeleteContacts;
        }
        #endregion

        #region Get Functions

        /// <summary>
        /// Returns the current user's security XML for gUserID: the group security merged with the
        /// user's own security.
        /// </summary>
        public override string GetUserSecurity()
        {
            return this.m_oRetry.ExecuteWithRetry((conn) =>
            {
                return this.GetUserSecurity(conn, this.gUserID);
            });

        }

        private string GetUserSecurity(SqlConnection conn, Guid userID)
        {
            string securityXml, configuratorSecurityXml;

            // Only the user security output is requested; the configurator output comes back null
            // and is ignored.
            this.LoadAndMergeSecurityXml(conn, userID, null, true, false, out securityXml, out configuratorSecurityXml);

            return securityXml;
        }

        public override Guid GetPKVersionID(int PKVersion, Guid ConfiguratorID)
        {
            // Returns Guid.Empty when no version matches the configurator and PK version number.
            return this.m_oRetry.ExecuteWithRetry((conn) =>
            {
                Guid guVersion = System.Guid.Empty;

                using (SqlCommand command = new SqlCommand("Select VersionID from versions where ConfiguratorID = @ConfiguratorID and PKVersion = @PKVersion", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;
                    command.Parameters.AddWithValue("@ConfiguratorID", ConfiguratorID);
                    command.Parameters.AddWithValue("@PKVersion", PKVersion);
                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        // Only the first row is read. If several versions share the same pair, the
                        // first one the query returns wins.
                        if (oReader.Read())
                        {
                            guVersion = oReader.GetGuid(0);
                        }
                    }
                }

                return guVersion;
            });
        }

        public override bool CheckForPKVersion(Guid VersionID)
        {
            // The check runs under m_oLockObject, so it waits for the other locked methods on this
            // instance.
            lock (this.m_oLockObject)
            {
                // An empty version ID counts as present and returns true without touching the
                // database.
                if (VersionID == System.Guid.Empty)
                {
                    return true;
                }

                return this.m_oRetry.ExecuteWithRetry((conn) =>
                {
                    bool boolRet = false;
                    using (SqlCommand command = new SqlCommand("Select VersionID from versions where versionid = @VersionID", conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut;
                        command.Parameters.AddWithValue("@VersionID", VersionID);
                        using (SqlDataReader oReader = command.ExecuteReader())
                        {
                            // Any matching row sets the result to true; the loop simply drains the
                            // reader.
                            while (oReader.Read())
                            {
                                boolRet = true;
                            }
                        }
                    }

                    return boolRet;
                });
            }
        }


        public override int GetPKVersionNumber(Guid VersionID)
        {
            // -1 is returned when no version row matches, and it is declared outside the delegate,
            // so it stays -1 unless a row is read.
            int ReturnCode = -1;

            return this.m_oRetry.ExecuteWithRetry((conn) =>
            {
                using (SqlCommand command = new SqlCommand("Select PKVersion from versions where versionid = @VersionID", conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;
                    command.Parameters.AddWithValue("@VersionID", VersionID);
                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            ReturnCode = oReader.GetInt32(0);
                        }
                    }
                }

                return ReturnCode;
            });
        }

        /// <summary>
        /// Get the user security (from the database) adjusted for client data
        /// </summary>
        /// <param name="clientID">if a non-empty client ID is supplied, adjust security for client rules</param>
        /// <returns>XmlSecurity object containing per-client security data</returns>
        public override string GetUserClientSecurity(Guid clientID)
        {
            // Runs the client-aware merge for the current user gUserID inside the retry wrapper.
            return this.m_oRetry.ExecuteWithRetry((conn) =>
            {
                return this.GetUserClientSecurity(conn, this.gUserID, clientID);
            });
        }

        private string GetUserClientSecurity(SqlConnection conn, Guid userID, Guid clientID)
        {
            string securityXml, configuratorSecurityXml;

            // Only the configurator output is requested, and clientID is passed as a nullable
            // value so an empty client can be detected.
            this.LoadAndMergeSecurityXml(conn, userID, clientID, false, true, out securityXml, out configuratorSecurityXml);

            return configuratorSecurityXml;
        }

        /// <summary>
        /// Loads user and group security XML and merges them into one or both outputs, depending on
        /// the two flags.
        /// </summary>
        private void LoadAndMergeSecurityXml(SqlConnection conn, Guid userID, Guid? clientID, bool loadUserSecurity, bool loadConfiguratorSecurity, out string securityXml, out string configuratorSecurityXml)
        {
            securityXml = null;
            configuratorSecurityXml = null;

            // When neither flag is set, both outputs stay null and no queries run.
            if (!loadUserSecurity && !loadConfiguratorSecurity)
            {
                return;
            }

            // User and group XML are fetched once and shared by both merges below.
            string userSecurityXml = this.GetUserSecurityXML(conn, userID);
            string groupSecurityXml = this.GetGroupSecurityXML(conn, userID);

            if (loadUserSecurity)
            {
                // Group XML is merged with user XML, with the group XML as the first argument to
                // XMLMerger.
                securityXml = new XMLMerger(groupSecurityXml, userSecurityXml).MergeXML();
            }

            if (loadConfiguratorSecurity)
            {
                string clientSecurityXml = null;
                // A null or empty clientID leaves clientSecurityXml null, so only group and user
                // XML take part.
                if ((clientID ?? Guid.Empty) != Guid.Empty)
                {
                    clientSecurityXml = this.GetClientSecurityXML(clientID.Value, conn);
                }

                // Merge order is group, then client, then user, so the user XML is merged in last.
                configuratorSecurityXml = new XMLMerger(groupSecurityXml, clientSecurityXml).MergeXML();
                configuratorSecurityXml = new XMLMerger(configuratorSecurityXml, userSecurityXml).MergeXML();
            }
        }

        /// <summary>
        /// Runs the custom stored procedure configured to execute when a project is saved
        /// </summary>
        /// <param name="projectID">the ID of the project</param>
        /// <param name="parameterValue">value passed as the custom parameter</param>
        /// <param name="pplusConn">pplus connection object</param>
        /// <param name="trans">sql transaction for connection</param>
        private void ExecuteCustomStoredProcedureOnProjectSQLSave(int projectID, int parameterValue, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Runs under m_oLockObject, within the caller's connection and transaction.
            lock (this.m_oLockObject)
            {
                // No-op when there is no configuration or no procedure name, so callers can invoke
                // it on every save.
                if ((this.AppConfig == null) || String.IsNullOrEmpty(this.AppConfig.CustomStoredProcedureToExecuteOnProjectSQLSave))
                    return;

                // The procedure name comes straight from configuration, and it receives @ProjectID
                // and @CustomParam.
                SqlCommand command = new SqlCommand(this.AppConfig.CustomStoredProcedureToExecuteOnProjectSQLSave, pplusConn, trans);
                command.CommandType = CommandType.StoredProcedure;
                command.Parameters.AddWithValue("@ProjectID", projectID);
                command.Parameters.AddWithValue("@CustomParam", parameterValue);

                command.CommandTimeout = CommandTimeOut;

                command.ExecuteNonQuery();
            }
        }

        public override bool UpdateProjectName(int projectID, string projectName)
        {
            //Here for bug 6228 - sometimes when creating a new version it causes the project to get saved
            //and this saving will override things like the tax code set when choosing a client for a new
            //version ; we shouldn't save the project when we haven't changed any data but just saved the
            //version

            if ((this.AppConfig != null) && this.AppConfig.ProjectLevelDataForOpportunities)
                return true;

            // The load, the name comparison and the update all run under m_oLockObject and inside
            // one transaction.
            lock (this.m_oLockObject)
            {
                return this.m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    bool res = false;

                    // A null or empty name returns false without loading the project.
                    if (!String.IsNullOrEmpty(projectName))
                    {
                        // The project is loaded through the same connection and transaction that
                        // the update will use.
                        ProjectData project = this.LoadProject(projectID, conn, trans);

                        // An unchanged name also returns false, because no update is attempted.
                        if (project.ProjectName != projectName)
                        {
                            // The new name is set before GetHashCode is called, so the hash sent
                            // to the procedure reflects the renamed project.
                            project.ProjectName = projectName;

                            SqlCommand command = new SqlCommand("UpdateProjectName", conn, trans);
                            command.CommandType = CommandType.StoredProcedure;
                            command.Parameters.Add("@ProjectID", System.Data.SqlDbType.Int);
                            command.Parameters[0].Value = projectID;

                            // new support for Unicode in FENMERO
                            command.Parameters.Add("@ProjectName", WeltaRia.DetermineI18NStatus.GetVarCharType(this.ConnectionString));
                            command.Parameters[1].Value = projectName;

                            command.Parameters.Add("@HashCode", System.Data.SqlDbType.Int);
                            command.Parameters[2].Value = project.GetHashCode();

                            command.CommandTimeout = CommandTimeOut;

                            // The procedure's first result row is read back to confirm that the
                            // rename took effect.
                            using (SqlDataReader oReader = command.ExecuteReader())
                            {
                                // the stored procedure returns 1 record - use that
                                // to check against the projectName passed in - if they are the same we know ProjectName
                                // was udpated properly
                                if (oReader.Read() && oReader["ProjectName"] != System.DBNull.Value)
                                {
                                    // This reads column 0 as the name, which assumes the procedure
                                    // returns ProjectName as its first column.
                                    res = oReader.GetString(0) == projectName;
                                }
                            }
                        }
                    }

                    return res;
                });
            }
        }

        public override ProjectConfigQuestionList LoadProjectQuestionsConfig()
        {
            lock (this.m_oLockObject)
            {
                return this.m_oRetry.ExecuteWithRetry((conn) =>
                {
                    ProjectConfigQuestionList configQuestions = null;

                    // Reads one question configuration per configurator from the stored procedure.
                    SqlCommand command = new SqlCommand("DisplayProjectConfiguratorQuestions", conn);
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oReader = command.ExecuteReader())
                    {
                        // The list is created before any row is read, so a result with no rows
                        // returns an empty list rather than null.
                        configQuestions = new ProjectConfigQuestionList();
                        while (oReader.Read())
                        {
                            ProjectConfigQuestion config = new ProjectConfigQuestion();
                            // Columns are read by position: 0 is ID, 1 is ConfiguratorID, and 2
                            // through 9 are Question1 through Question8. The procedure must keep
                            // that column order.
                            config.ID = oReader.GetInt32(0);
                            config.ConfiguratorID = oReader.GetGuid(1);

                            // NULL is checked by column name but the value is read by position, so
                            // any question left NULL keeps the default value of the property.
                            if (oReader["Question1"] != System.DBNull.Value)
                                config.Question1 = oReader.GetString(2);

                            if (oReader["Question2"] != System.DBNull.Value)
                                config.Question2 = oReader.GetString(3);

                            if (oReader["Question3"] != System.DBNull.Value)
                                config.Question3 = oReader.GetString(4);

                            if (oReader["Question4"] != System.DBNull.Value)
                                config.Question4 = oReader.GetString(5);

                            if (oReader["Question5"] != System.DBNull.Value)
                                config.Question5 = oReader.GetString(6);

                            if (oReader["Question6"] != System.DBNull.Value)
                                config.Question6 = oReader.GetString(7);

                            if (oReader["Question7"] != System.DBNull.Value)
                                config.Question7 = oReader.GetString(8);

                            if (oReader["Question8"] != System.DBNull.Value)
                                config.Question8 = oReader.GetString(9);

                            configQuestions.Add(config);
                        }
                    }

                    return configQuestions;

                });
            }
        }
        #endregion

        #endregion

        #region Other

        #region Client management functions

        /// <summary>
        /// Saves the customer project data in Sqlserver database
        /// </summary>
        /// <param name="project">ProjectData of the project to be saved</param>
        /// <param name="projectID">New or Existing ProjectID</param>
        /// <param name="lastServerUpdate">Local Project's/Customer Data DateTime</param>
        /// <returns>True or False</returns>
        /// <exception cref="InvalidOperationException">
        /// Thrown when the project.Modified and the existing Project's Last Modified date doesn't
        /// match.  This indicates that the project was modified by someone else before this project
        /// instance can be saved.
        /// </exception>
        public override bool AddOrSaveProject(ProjectData project, out int projectID, DateTime lastServerUpdate)
        {
            // An out parameter cannot be captured inside a lambda, so the ID is written to this
            // local and copied to projectID after the retry call.
            int projectIDtemp = 0;

            // The overload that takes a connection and transaction does the actual work inside one
            // transaction.
            bool bSuccess = this.m_oRetry.ExecuteWithRetry((conn, trans) => AddOrSaveProject(project, out projectIDtemp,
                lastServerUpdate, conn, trans));
            // projectID is assigned only after ExecuteWithRetry has returned without throwing.
            projectID = projectIDtemp;
            return bSuccess;

        }
        #endregion
        #endregion

    }
}
