/*
 * Reads and writes contact records and a short user list against SQL Server through
 * m_oRetry.ExecuteWithRetry, which hands each lambda an open connection, plus a transaction in the
 * write paths. GetContact fills a ClientsStruct from the GetContact procedure and then, on the
 * same connection, loads preferences and discount codes only when HavePreferences is set, and
 * always loads linked client IDs. AddContact inserts or updates the contacts row through a data
 * adapter, then replaces preference, discount-code and client-link rows by deleting them all and
 * re-adding each one. Preference names and value formats written by SaveContactPreferences must
 * match what LoadContactPreferences parses.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using ZALDETIA.IDataAccess;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.User;
using System.Windows.Forms;


using ZALDETIA.CommonLibrary.Preferences;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region UserInfo

        /// <summary>
        /// Returns the ID and name of users with Manufacturer = 1 whose group security XML or own
        /// security XML matches the given text, ordered by user name.
        /// </summary>
        public override clsUserList GetLimitedUserInfoBySecurity(string security)
        {
            // The list is created inside the lambda, so each run of it starts from an empty list
            // rather than adding to rows from an earlier run.
            return this.m_oRetry.ExecuteWithRetry(conn =>
            {
                string strCommand;
                // The value is used as a LIKE pattern, so the caller must include any % wildcards;
                // without them only security XML exactly equal to the string matches.
                strCommand = "Select Users.UserID, Users.Username From dbo.Users inner join Groups on Users.GroupID = Groups.groupId where Users.Manufacturer = 1 and (Groups.groupSecurityXML like @Security or Users.SecurityXML like @security) order by UserName";

                clsUserList users = new clsUserList();
                using (SqlCommand oCommand = new SqlCommand(strCommand, conn))
                {
                    // Only one parameter value is supplied for both pattern references in the
                    // query text.
                    oCommand.Parameters.AddWithValue("@Security", security);

                    using (SqlDataReader reader = oCommand.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ZALDETIA.User.clsUser oUser = new ZALDETIA.User.clsUser();

                            // Columns are read by position, so the order of the select list above
                            // must stay UserID, then Username.
                            oUser.UserID = reader.GetGuid(0);
                            oUser.UserName = reader.GetString(1);

                            users.Add(oUser);
                        }
                    }
                }
                return users;
            });
        }
        #endregion

        #region Contacts
        /// <summary>
        /// Returns the contact's last-updated time from the GetContactLastUpdated procedure, or
        /// DateTime.MinValue when no row comes back or the value is NULL, so callers can compare
        /// against MinValue to detect "unknown".
        /// </summary>
        public override DateTime GetContactLastUpdated(Guid contactID)
        {
            return this.m_oRetry.ExecuteWithRetry(conn =>
            {
                DateTime contactLastUpdated = DateTime.MinValue;

                SqlCommand oCommand = new SqlCommand("GetContactLastUpdated", conn);
                oCommand.CommandType = CommandType.StoredProcedure;
                oCommand.Parameters.AddWithValue("@ContactID", contactID);

                using (SqlDataReader reader = oCommand.ExecuteReader())
                {
                    // Only the first row is read; any further rows are ignored.
                    if (reader.Read() && !reader.IsDBNull(0))
                    {
                        contactLastUpdated = reader.GetDateTime(0);
                    }
                }

                return contactLastUpdated;
            });
        }

        /// <summary>
        /// Builds a full contact: the main row, then the ship-to/bill sync, then optional
        /// preferences and discount codes, then client links, all on one connection inside one
        /// retry lambda.
        /// </summary>
        public override ClientsStruct GetContact(Guid contactID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                ClientsStruct oCD = new ClientsStruct();

                // This is the main column fill. It fills the clientsstruct column with things like name and address.
                SqlCommand oCommand = new SqlCommand("GetContact", conn);
                oCommand.CommandType = CommandType.StoredProcedure;
                oCommand.Parameters.AddWithValue("@ContactID", contactID);

                // The using block closes the reader before any later command runs on this
                // connection, which an open reader would otherwise block unless the connection
                // allows multiple active result sets.
                using (SqlDataReader reader = oCommand.ExecuteReader())
                {
                    // ClientID is set before filling so that FillClientStructFromRow keeps it and
                    // does not overwrite it from the ContactID column; if no row comes back the
                    // struct keeps this ID with all other fields at their defaults.
                    oCD.ClientID = contactID;
                    FillClientStructFromRow(reader, oCD);
                }

                // sync Ship to bill from customer record.
                oCD.ShippingToContact();

                // HavePreferences comes from the contact row just read, so it must be filled
                // before this check.
                if (oCD.HavePreferences)
                {
                    LoadContactPreferences(oCD, conn);

                    // To avoid loading pricelist and dicounts, which may be very large, 
                    // check oCD.HavePreferences, which is set upon saving a contact, indiciating that it has pricelist and discounts that should be load.

                    LoadDiscountCodePreferences(oCD, conn);
                }

                // Client links are loaded for every contact, whether or not it has preferences.
                oCD.ClientIDs = LoadContactClientIDs(oCD.ClientID, conn);

                return oCD;
            });
        }

        /// <summary>
        /// Returns the client IDs linked to a contact, one per row of GetContactClientIDS, in the
        /// order the procedure returns them; an empty list when there are none.
        /// </summary>
        private List<Guid> LoadContactClientIDs(Guid contactID, SqlConnection pplusConn)
        {
            List<Guid> clientIDs = new List<Guid>();

            SqlCommand oCommand = new SqlCommand("GetContactClientIDS", pplusConn);
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.Parameters.AddWithValue("@ContactID", contactID);

            using (SqlDataReader reader = oCommand.ExecuteReader())
            {
                while (reader.Read())
                {
                    clientIDs.Add(reader.GetGuid(0));
                }
            }

            return clientIDs;
        }

        /// <summary>
        /// Fills the given list with the contact's discount codes for one context, using the
        /// customer list price procedure for CustomerListPrice and the normal discount procedure
        /// for any other context.
        /// </summary>
        private void LoadDiscountCodePreferences(Guid contactID, DiscountCodeList DiscountCodeListToLoad, DiscountCodesContext DiscountCodesContext, SqlConnection pplusConn)
        {
            // Clearing first makes a reload replace the list instead of appending duplicates.
            DiscountCodeListToLoad.Clear();

            var cmdName = DiscountCodesContext == DiscountCodesContext.CustomerListPrice ? "GetContactsToCustomerListPriceCodes" : "GetContactsToDiscountCodes";
            SqlCommand o = new SqlCommand(cmdName, pplusConn);
            o.CommandType = CommandType.StoredProcedure;
            o.Parameters.AddWithValue("@contactID", contactID);

            using (SqlDataReader reader = o.ExecuteReader())
            {
                while (reader.Read())
                {
                    var dc = new DiscountCode();
                    dc.ID = (Guid)reader["DiscountCodeID"];
                    dc.Name = (string)reader["Name"];
                    dc.Percent = Convert.ToDouble(reader["Percentage"]);
                    // A NULL BrandID leaves the DiscountCode's default BrandID; otherwise the
                    // value goes through its string form and int.Parse, so it must be a whole
                    // number.
                    if (reader["BrandID"] != DBNull.Value)
                    {
                        dc.BrandID = int.Parse(reader["BrandID"].ToString());
                    }


                    DiscountCodeListToLoad.Add(dc);
                }
            }

        }


        /// <summary>
        /// Loads both code lists for a contact, normal discounts first, then customer list price
        /// codes, each list cleared and refilled.
        /// </summary>
        private void LoadDiscountCodePreferences(ClientsStruct oCD, SqlConnection pplusConn)
        {
            var contactID = oCD.ClientID;
            LoadDiscountCodePreferences(contactID, oCD.DiscountCodes, DiscountCodesContext.Normal, pplusConn);
            LoadDiscountCodePreferences(contactID, oCD.CustomerListPriceCodes, DiscountCodesContext.CustomerListPrice, pplusConn);
        }

        /// <summary>
        /// Reads the contact's preference rows: known names are parsed into typed fields of oCD,
        /// and every other name becomes a clsPreferences entry appended to ConfiguratorPreferences.
        /// </summary>
        private void LoadContactPreferences(ClientsStruct oCD, SqlConnection pplusConn)
        {
            SqlCommand o = new SqlCommand("GetContactPreferences", pplusConn);
            o.CommandType = CommandType.StoredProcedure;
            o.Parameters.AddWithValue("@ContactID", oCD.ClientID);
            using (SqlDataReader reader = o.ExecuteReader())
            {
                while (reader.Read())
                {
                    // A row with a NULL name or NULL value is skipped entirely, so it sets no
                    // field and adds no configurator entry.
                    if (reader["Name"] != DBNull.Value && reader["QuestionAnswerValue"] != DBNull.Value)
                    {
                        string prefName = (string)reader["Name"];
                        switch (prefName)
                        {
                            // Numbers are parsed with the invariant culture to match
                            // SaveContactPreferences, so "0.15" reads as 0.15 even on a machine
                            // whose decimal separator is a comma.
                            case "MarkupPct": oCD.MarginPctPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "MarkupAmt": oCD.MarginAmtPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "Tax1": oCD.Tax1Preference = Convert.ToDouble(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "Tax2": oCD.Tax2Preference = Convert.ToDouble(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "FreightPct": oCD.FreightPctPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "FreightAmt": oCD.FreightAmtPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "LaborAmt": oCD.LaborAmtPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            case "LaborPct": oCD.LaborPctPreference = Convert.ToSingle(reader["QuestionAnswerValue"], System.Globalization.CultureInfo.InvariantCulture); break;
                            // The saved value is bool.ToString(), that is "True" or "False", which
                            // Convert.ToBoolean accepts in any letter case; any other text throws.
                            case "LaborTaxable": oCD.LaborTaxablePreference = Convert.ToBoolean(reader["QuestionAnswerValue"]); break;
                            case "FrieghtTaxable": oCD.FreightTaxablePreference = Convert.ToBoolean(reader["QuestionAnswerValue"]); break;
                            // The saved value is the enum's integer as text, for example "2";
                            // Enum.ToObject does not check that the number is a defined
                            // MarkupTypes member.
                            case "PricingType": oCD.MarkupType = (Quotation.MarkupTypes)Enum.ToObject(typeof(Quotation.MarkupTypes), Convert.ToInt32(reader["QuestionAnswerValue"])); break;

                            // Any name not matched above lands here, so a fixed key renamed on the
                            // save side without changing its case label would come back as a
                            // configurator preference instead of a typed field.
                            default:
                                {
                                    clsPreferences preferences = new clsPreferences();
                                    if (reader["Name"] != DBNull.Value) preferences.Name = (string)reader["Name"];
                                    if (reader["QuestionAnswerName"] != DBNull.Value) preferences.AnswerName = (string)reader["QuestionAnswerName"];
                                    if (reader["QuestionAnswerValue"] != DBNull.Value) preferences.AnswerValue = (string)reader["QuestionAnswerValue"];
                                    if (reader["GroupName"] != DBNull.Value) preferences.GroupName = (string)reader["GroupName"];
                                    if (reader["HeaderName"] != DBNull.Value) preferences.HeaderName = (string)reader["HeaderName"];
                                    if (reader["BackendGroupName"] != DBNull.Value) preferences.BackendGroupName = reader["BackendGroupName"].ToString();
                                    if (reader["BrandID"] != DBNull.Value) preferences.BrandID = Convert.ToInt32(reader["BrandID"]);

                                    oCD.ConfiguratorPreferences.Add(preferences);
                                    break;
                                }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies the reader's first row into oCD, leaving each field untouched where its column is
        /// NULL; if there is no row, nothing changes.
        /// </summary>
        private void FillClientStructFromRow(SqlDataReader oReader, ClientsStruct oCD)
        {
            // Only one row is consumed; the caller's reader is not advanced past it.
            if (oReader.Read())
            {
                // ContactID is taken from the row only when the caller left ClientID empty, so an
                // ID set beforehand always wins.
                if (oCD.ClientID == Guid.Empty && oReader["ContactID"] != System.DBNull.Value) oCD.ClientID = (Guid)oReader["ContactID"];
                if (oReader["LastUpdated"] != System.DBNull.Value) oCD.LastServerUpdate = (DateTime)oReader["LastUpdated"];
                if (oReader["ShipName"] != System.DBNull.Value) oCD.ShipName = (string)oReader["ShipName"];
                if (oReader["ShipAddr1"] != System.DBNull.Value) oCD.ShipAddr1 = (string)oReader["ShipAddr1"];
                if (oReader["ShipAddr2"] != System.DBNull.Value) oCD.ShipAddr2 = (string)oReader["ShipAddr2"];
                if (oReader["ShipCity"] != System.DBNull.Value) oCD.ShipCity = (string)oReader["ShipCity"];
                if (oReader["ShipState"] != System.DBNull.Value) oCD.ShipState = (string)oReader["ShipState"];
                if (oReader["ShipZip"] != System.DBNull.Value) oCD.ShipZip = (string)oReader["ShipZip"];
                if (oReader["ShipPhone"] != System.DBNull.Value) oCD.ShipPhone = (string)oReader["ShipPhone"];
                if (oReader["ShipFax"] != System.DBNull.Value) oCD.ShipFax = (string)oReader["ShipFax"];
                // The boxed value is unboxed directly as int, so this column must come back as a
                // SQL int; any other integer type throws InvalidCastException.
                if (oReader["CreditHold"] != System.DBNull.Value) oCD.CreditHold = Convert.ToBoolean((int)oReader["CreditHold"]);
                // The value must arrive as a SQL float (a .NET double); it is then narrowed to
                // float, so a value such as 0.1 may lose precision.
                if (oReader["ShipDiscount"] != System.DBNull.Value) oCD.ShipDiscount = (float)(double)oReader["ShipDiscount"];
                if (oReader["ShipPaymentTerm"] != System.DBNull.Value) oCD.ShipPaymentTerm = (string)oReader["ShipPaymentTerm"];
                if (oReader["IntegrationID"] != System.DBNull.Value) oCD.IntegrationID = Convert.ToString(oReader["IntegrationID"]);

                if (oReader["BillName"] != System.DBNull.Value) oCD.BillName = (string)oReader["BillName"];
                if (oReader["BillAddr1"] != System.DBNull.Value) oCD.BillAddr1 = (string)oReader["BillAddr1"];
                if (oReader["BillAddr2"] != System.DBNull.Value) oCD.BillAddr2 = (string)oReader["BillAddr2"];
                if (oReader["BillCity"] != System.DBNull.Value) oCD.BillCity = (string)oReader["BillCity"];
                if (oReader["BillState"] != System.DBNull.Value) oCD.BillState = (string)oReader["BillState"];
                if (oReader["BillZip"] != System.DBNull.Value) oCD.BillZip = (string)oReader["BillZip"];
                if (oReader["BillPhone"] != System.DBNull.Value) oCD.BillPhone = (string)oReader["BillPhone"];
                if (oReader["BillFax"] != System.DBNull.Value) oCD.BillFax = (string)oReader["BillFax"];
                if (oReader["BillAddr1"] != System.DBNull.Value) oCD.BillAddr1 = (string)oReader["BillAddr1"];
                if (oReader["BillCustomerInfo"] != System.DBNull.Value) oCD.BillCustomerInfo = (string)oReader["BillCustomerInfo"];
                if (oReader["ShipCustomerInfo"] != System.DBNull.Value) oCD.ShipCustomerInfo = (string)oReader["ShipCustomerInfo"];
                if (oReader["BillingAsShip"] != System.DBNull.Value) oCD.BillingSameAsShipping = Convert.ToBoolean((int)oReader["BillingAsShip"]);
                if (oReader["HavePreferences"] != System.DBNull.Value) oCD.HavePreferences = Convert.ToBoolean((int)oReader["HavePreferences"]);
                // The disclaimer is stored as a byte array and passed through Zip.UnZipData before
                // being assigned.
                if (oReader["Disclaimer"] != System.DBNull.Value) oCD.DisclaimerPreference = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oReader["Disclaimer"]);
                if (oReader["Lot"] != System.DBNull.Value) oCD.Lot = (string)oReader["Lot"];
                if (oReader["ShipCountry"] != System.DBNull.Value) oCD.ShipCountry = (string)oReader["ShipCountry"];
                if (oReader["BillCountry"] != System.DBNull.Value) oCD.BillCountry = (string)oReader["BillCountry"];
                if (oReader["ShipCounty"] != System.DBNull.Value) oCD.ShipCounty = (string)oReader["ShipCounty"];
                if (oReader["BillCounty"] != System.DBNull.Value) oCD.BillCounty = (string)oReader["BillCounty"];
                if (oReader["CustAccountID"] != System.DBNull.Value) oCD.CustAccountID = Convert.ToInt32(oReader["CustAccountID"]);
                // The stored bytes are unzipped and handed to
                // ShipBrandDiscounts.LoadSerialization, which fills the existing
                // ShipBrandDiscounts object rather than replacing it.
                if (oReader["ShipBrandDiscountsComp"] != System.DBNull.Value) oCD.ShipBrandDiscounts.LoadSerialization(ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oReader["ShipBrandDiscountsComp"]));
                if (oReader["clientdisclaimerID"] != System.DBNull.Value) oCD.ClientDisclaimerID = Convert.ToInt32(oReader["clientdisclaimerID"]);
                if (oReader["ShipPhoneCountry"] != System.DBNull.Value) oCD.ShipPhoneCountryCode = Convert.ToString(oReader["ShipPhoneCountry"]);
                if (oReader["ShipPhoneAreaCode"] != System.DBNull.Value) oCD.ShipPhoneAreaCode = Convert.ToInt32(oReader["ShipPhoneAreaCode"]);
                if (oReader["ShipPhoneNumber"] != System.DBNull.Value) oCD.ShipPhoneNumber = Convert.ToInt32(oReader["ShipPhoneNumber"]);
                if (oReader["ShipPhoneExtension"] != System.DBNull.Value) oCD.ShipPhoneExtension = Convert.ToString(oReader["ShipPhoneExtension"]);
                if (oReader["ShipFaxCountry"] != System.DBNull.Value) oCD.ShipFaxCountryCode = Convert.ToString(oReader["ShipFaxCountry"]);
                if (oReader["ShipFaxAreaCode"] != System.DBNull.Value) oCD.ShipFaxAreaCode = Convert.ToInt32(oReader["ShipFaxAreaCode"]);
                if (oReader["ShipFaxNumber"] != System.DBNull.Value) oCD.ShipFaxNumber = Convert.ToInt32(oReader["ShipFaxNumber"]);
                if (oReader["ShipFaxExtension"] != System.DBNull.Value) oCD.ShipFaxExtension = Convert.ToString(oReader["ShipFaxExtension"]);
                if (oReader["BillPhoneCountry"] != System.DBNull.Value) oCD.BillPhoneCountryCode = Convert.ToString(oReader["BillPhoneCountry"]);
                if (oReader["BillPhoneAreaCode"] != System.DBNull.Value) oCD.BillPhoneAreaCode = Convert.ToInt32(oReader["BillPhoneAreaCode"]);
                if (oReader["BillPhoneNumber"] != System.DBNull.Value) oCD.BillPhoneNumber = Convert.ToInt32(oReader["BillPhoneNumber"]);
                if (oReader["BillPhoneExtension"] != System.DBNull.Value) oCD.BillPhoneExtension = Convert.ToString(oReader["BillPhoneExtension"]);
                if (oReader["BillFaxCountry"] != System.DBNull.Value) oCD.BillFaxCountryCode = Convert.ToString(oReader["BillFaxCountry"]);
                if (oReader["BillFaxAreaCode"] != System.DBNull.Value) oCD.BillFaxAreaCode = Convert.ToInt32(oReader["BillFaxAreaCode"]);
                if (oReader["BillFaxNumber"] != System.DBNull.Value) oCD.BillFaxNumber = Convert.ToInt32(oReader["BillFaxNumber"]);
                if (oReader["BillFaxExtension"] != System.DBNull.Value) oCD.BillFaxExtension = Convert.ToString(oReader["BillFaxExtension"]);

                if (oReader["ShipFirstName"] != System.DBNull.Value) oCD.ShipFirstName = (string)oReader["ShipFirstName"];
                if (oReader["ShipLastName"] != System.DBNull.Value) oCD.ShipLastName = (string)oReader["ShipLastName"];
                if (oReader["ShipEmail"] != System.DBNull.Value) oCD.ShipEmail = (string)oReader["ShipEmail"];
                // The integer is cast to StatusTypes without a range check, so an undefined number
                // becomes an undefined enum value.
                if(oReader["Status"] != System.DBNull.Value) oCD.Status = (StatusTypes)Convert.ToInt32(oReader["Status"]);
                if (oReader["ExtraField1"] != System.DBNull.Value) oCD.ContactExtraField1 = (string)oReader["ExtraField1"];
                if (oReader["ExtraField2"] != System.DBNull.Value) oCD.ContactExtraField2 = (string)oReader["ExtraField2"];
                if (oReader["ExtraField3"] != System.DBNull.Value) oCD.ContactExtraField3 = (string)oReader["ExtraField3"];
                
            }
        }

        /// <summary>
        /// Runs the DeleteContact procedure in the transaction supplied by the retry helper; what
        /// related rows it removes is decided by the procedure.
        /// </summary>
        public override void DeleteContact(Guid contactID)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                SqlCommand oCommand = new SqlCommand("DeleteContact", conn, trans);
                oCommand.CommandType = CommandType.StoredProcedure;
                oCommand.Parameters.AddWithValue("@ContactID", contactID);
                oCommand.ExecuteNonQuery();
            });
        }

        /// <summary>
        /// Inserts or updates the contact row, then writes preferences and discount codes when
        /// HavePreferences is set, and always rewrites client links, all on the same connection and
        /// transaction.
        /// </summary>
        public override void AddContact(ClientsStruct oCD, Guid userID)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string sqlSelectStatement;

                // A contact with no ID is treated as new and gets a fresh ID below.
                if (oCD.ClientID == Guid.Empty)
                {
                    // The 1=0 filter returns no rows but still gives the adapter the table schema,
                    // so a new row can be built with every column.
                    sqlSelectStatement = @"Select * from contacts where 1=0"; // pull back no records to fill
                    // The new ID is written back into the caller's oCD, so a second run of this
                    // lambda takes the else branch and looks the row up by that ID.
                    oCD.ClientID = Guid.NewGuid();
                }
                else
                {
                    sqlSelectStatement = @"Select * from contacts where Contactid = @ContactID";
                }

                SqlCommand selectCommand = new SqlCommand(sqlSelectStatement, conn, trans) { CommandType = CommandType.Text };
                // The parameter is added in both cases; the 1=0 query simply never references it.
                selectCommand.Parameters.AddWithValue("@ContactID", oCD.ClientID);
                SqlDataAdapter oDataAdapter = new SqlDataAdapter(selectCommand);

                DataSet dsAll = new DataSet();
                // The command builder derives INSERT and UPDATE statements from the select;
                // AddWithKey loads the primary key it needs to build the UPDATE.
                SqlCommandBuilder cmdBuilder = new SqlCommandBuilder(oDataAdapter);
                oDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                oDataAdapter.Fill(dsAll, "Contacts");

                DataRow thisRow;
                // No row means either a new contact or a given ID not yet in the table; both cases
                // insert a row with that ID.
                if (dsAll.Tables[0].Rows.Count == 0)
                {
                    thisRow = dsAll.Tables[0].NewRow();
                }
                else
                {
                    thisRow = dsAll.Tables[0].Rows[0];
                }

                // FillContactRow writes the struct's fields into the row before the key and owner
                // columns are set below.
                FillContactRow(thisRow, oCD);

                // ContactID and UserID are set only on a new row, so updating an existing contact
                // keeps its original UserID.
                if (dsAll.Tables[0].Rows.Count == 0)
                {
                    thisRow["ContactID"] = oCD.ClientID;
                    thisRow["UserID"] = userID; // Update User ID.
                    dsAll.Tables[0].Rows.Add(thisRow);
                }

                // Update sends an INSERT for the added row or an UPDATE for a modified existing
                // row, based on the row's state.
                oDataAdapter.Update(dsAll, "Contacts");
                // The same HavePreferences flag gates loading in GetContact, so preferences saved
                // with it false are neither rewritten here nor read back later.
                if (oCD.HavePreferences)
                {
                    SaveContactPreferences(oCD, conn, trans);
                    SaveDiscountCodePreferences(oCD, conn, trans);
                }

                // Client links are replaced on every save, so an empty ClientIDs list removes all
                // links for the contact.
                SaveContactClients(oCD, conn, trans);
            });
        }

        /// <summary>
        /// Replaces the contact's client links: one delete of all existing links, then one
        /// AddContactToClient call per entry in ClientIDs.
        /// </summary>
        private void SaveContactClients(ClientsStruct oCD, SqlConnection conn, SqlTransaction trans)
        {
            string cmd = "DeleteContactsToClients";
            SqlCommand o = new SqlCommand(cmd, conn, trans);
            o.CommandType = CommandType.StoredProcedure;
            o.Parameters.AddWithValue("@ContactID", oCD.ClientID);
            o.ExecuteNonQuery();

            cmd = "AddContactToClient";
            // Each list entry is sent as-is, so a repeated client ID produces a repeated call and
            // the procedure decides what happens to it.
            foreach (Guid clientID in oCD.ClientIDs)
            {
                SqlCommand oCommand = new SqlCommand(cmd, conn, trans);
                oCommand.CommandType = CommandType.StoredProcedure;
                oCommand.Parameters.AddWithValue("@ContactID", oCD.ClientID);
                oCommand.Parameters.AddWithValue("@ClientID", clientID);
                oCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Rewrites both code lists for a contact, normal discounts first, then customer list price
        /// codes, using the same transaction.
        /// </summary>
        private void SaveDiscountCodePreferences(ClientsStruct oCD, SqlConnection conn, SqlTransaction trans)
        {
            var contactID = oCD.ClientID;
            SaveDiscountCodePreferences(contactID, DiscountCodesContext.Normal, oCD.DiscountCodes, conn, trans);
            SaveDiscountCodePreferences(contactID, DiscountCodesContext.CustomerListPrice, oCD.CustomerListPriceCodes, conn, trans);

        }

        /// <summary>
        /// Deletes all of the contact's codes for one context and re-adds the list, so saving an
        /// empty list clears that context.
        /// </summary>
        private void SaveDiscountCodePreferences(Guid contactID, DiscountCodesContext DiscountCodesContext, DiscountCodeList DiscountCodeList, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand oCommand;
            var cmdName = DiscountCodesContext == DiscountCodesContext.CustomerListPrice ? "DeleteContactsToCustomerListPriceCodes" : "DeleteContactsToDiscountCodes";
            oCommand = new SqlCommand(cmdName, conn, trans);
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.Parameters.AddWithValue("@contactID", contactID);
            oCommand.ExecuteNonQuery();

            // The add procedure is chosen by the same context rule as the delete above, so both
            // always target the same link table.
            cmdName = DiscountCodesContext == DiscountCodesContext.CustomerListPrice ? "AddContactsToCustomerListPriceCodes" : "AddContactsToDiscountCodes";
            if (DiscountCodeList.Count > 0)
            {
                foreach (DiscountCode dc in DiscountCodeList)
                {
                    oCommand = new SqlCommand(cmdName, conn, trans);
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@ContactID", contactID);
                    oCommand.Parameters.AddWithValue("@DiscountCodeID", dc.ID);
                    // Only the code ID and percentage are sent; Name and BrandID are read back
                    // from the procedure's result columns on load.
                    oCommand.Parameters.AddWithValue("@Percentage", dc.Percent);
                    oCommand.ExecuteNonQuery();
                }
            }


        }
        /// <summary>
        /// Deletes every preference row for the contact, then writes eleven fixed keys followed by
        /// one row per configurator preference.
        /// </summary>
        private void SaveContactPreferences(ClientsStruct oCD, SqlConnection conn, SqlTransaction trans)
        {
            string cmd = "DeleteContactPreferences";
            SqlCommand o = new SqlCommand(cmd, conn, trans);
            o.CommandType = CommandType.StoredProcedure;
            o.Parameters.AddWithValue("@ContactID", oCD.ClientID);
            o.ExecuteNonQuery();

            // The key names below must match the case labels in LoadContactPreferences exactly,
            // letter for letter, or the values come back as configurator preferences.
            cmd = "AddContactPreference";
            // Invariant culture keeps the decimal point fixed, for example 0.15f is written as
            // "0.15" rather than "0,15", so LoadContactPreferences can parse it on any machine.
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "MarkupPct", oCD.MarginPctPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "MarkupAmt", oCD.MarginAmtPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "Tax1", oCD.Tax1Preference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "Tax2", oCD.Tax2Preference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "FreightPct", oCD.FreightPctPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "FreightAmt", oCD.FreightAmtPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "LaborAmt", oCD.LaborAmtPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "LaborPct", oCD.LaborPctPreference.ToString(System.Globalization.CultureInfo.InvariantCulture), trans);
            // bool.ToString() writes "True" or "False", the form Convert.ToBoolean reads back.
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "LaborTaxable", oCD.LaborTaxablePreference.ToString(), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "FrieghtTaxable", oCD.FreightTaxablePreference.ToString(), trans);
            AddContactPreferenceRow(cmd, conn, oCD.ClientID, "PricingType", ((int)oCD.MarkupType).ToString(), trans);

            // Configurator preferences are written after the fixed keys with all of their fields.
            foreach (clsPreferences preferences in oCD.ConfiguratorPreferences)
            {
                AddContactPreferenceRow(cmd, conn, oCD.ClientID, preferences.Name, preferences.AnswerName, preferences.AnswerValue, preferences.GroupName, preferences.HeaderName, preferences.BackendGroupName, preferences.BrandID, trans);
            }
        }

        /// <summary>
        /// Writes one fixed-key preference row, sending the same string as both the answer name and
        /// the answer value.
        /// </summary>
        private void AddContactPreferenceRow(string cmdString, SqlConnection conn, Guid contactID, string name, string value, SqlTransaction trans)
        {
            SqlCommand oCommand = new SqlCommand(cmdString, conn, trans);
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.Parameters.AddWithValue("@ContactID", contactID);
            oCommand.Parameters.AddWithValue("@Name", name);
            oCommand.Parameters.AddWithValue("@QuestionAnswerName", value);
            oCommand.Parameters.AddWithValue("@QuestionAnswerValue", value);
            // Fixed keys carry no group, backend group or brand, so these are sent as NULL.
            oCommand.Parameters.AddWithValue("@GroupName", DBNull.Value);
            oCommand.Parameters.AddWithValue("@BackendGroupName", DBNull.Value);
            oCommand.Parameters.AddWithValue("@BrandID", DBNull.Value);
            oCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Writes one configurator preference row with every field taken from the caller's
        /// arguments.
        /// </summary>
        private void AddContactPreferenceRow(string cmdString, SqlConnection pplusConn, Guid contactID, string name, string answerName, string answerValue, string groupName, string headerName, string backendGroupName, int brandID, SqlTransaction trans)
        {
            SqlCommand o = new SqlCommand(cmdString, pplusConn, trans);
            o.CommandType = CommandType.StoredProcedure;
            o.Parameters.AddWithValue("@ContactID", contactID);
            o.Parameters.AddWithValue("@Name", name);
            o.Parameters.AddWithValue("@QuestionAnswerName", answerName);
            o.Parameters.AddWithValue("@QuestionAnswerValue", answerValue);
            o.Parameters.AddWithValue("@GroupName", groupName);
            o.Parameters.AddWithValue("@HeaderName", headerName);
            o.Parameters.AddWithValue("@BackendGroupName", backendGroupName);
            // BrandID is an int, so it is always sent as a number and never as NULL, unlike the
            // fixed-key overload.
            o.Parameters.AddWithValue("@BrandID", brandID);


            o.ExecuteNonQuery();
        }

        #endregion
    }
}
