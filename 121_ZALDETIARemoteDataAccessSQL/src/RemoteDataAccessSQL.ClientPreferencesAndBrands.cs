/*
 * Wraps SQL Server stored procedures for four client-side jobs: checking for duplicate clients,
 * saving or deleting a client's quoting preferences and discount codes, replacing client and user
 * brand links, and listing brands. Each public override passes a lambda to
 * m_oRetry.ExecuteWithRetry. The lambda receives a SqlConnection, and for writes also a
 * SqlTransaction. It then calls an overload that takes conn and trans, so several steps can run in
 * one transaction; SaveClientPreferences does this with DeleteClientPreferences and
 * SaveClientDiscountCodes. Lists are replaced rather than merged: the existing rows for the client
 * or user are deleted, then one row is inserted per item. The duplicate check builds its
 * parameters from AppConfig.DuplicateClientCheckFields.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary.Brands;
using System.Text.RegularExpressions;
using System.Net.Http;
using Newtonsoft.Json;
using ZALDETIA.ApplicationConfiguration;
using System.Data.SqlTypes;
using System.Windows.Forms;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        # region Client Related Routines
        # region Client-Client Preferences Related Routines
        /// <summary>
        /// Check for duplicate clients
        /// </summary>
        /// <param name="client">ClientData object which contains information for what to check against. This object can contain ClientID, ClientName, BillTo, BillName, etc.</param>
        /// <returns>A list of duplicate clients or an empty list (never null)</returns>
        public override DuplicateClientList CheckForDuplicateClients(ClientData client)
        {
            // Uses the read-only delegate form, which receives only a connection. The list built
            // inside the delegate is returned to the caller through ExecuteWithRetry.
            return m_oRetry.ExecuteWithRetry<DuplicateClientList>(delegate(SqlConnection conn)
            {
                DuplicateClientList duplicates = new DuplicateClientList();

                // With no check fields configured, the method returns an empty list without
                // running a command. This is one way the "never null" promise holds.
                if (AppConfig.DuplicateClientCheckFields.Count == 0)
                    return duplicates;

                // The procedure receives only the parameters added below. Any column not added is
                // left to the procedure's own parameter defaults.
                SqlCommand cmd = new SqlCommand("[dbo].[CheckForDuplicateClients]", conn);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                // A client with Guid.Empty as its ID sends no @ClientID parameter at all.
                if (client.ClientID != Guid.Empty) cmd.Parameters.AddWithValue("@ClientID", client.ClientID);
                // Each configured field name is matched case-insensitively after ToLower, so
                // "Clients.BillCity" and "clients.billcity" both select @BillCity. Names that
                // match no case are skipped.
                foreach (string s in AppConfig.DuplicateClientCheckFields)
                {
                    switch (s.ToLower())
                    {
                        // Billing-side fields send the client's own value, but only when it is
                        // non-empty. A blank field on the client adds no parameter, so that column
                        // is not offered for comparison.
                        case "clients.clientname":
                            if (!string.IsNullOrEmpty(client.ClientName)) cmd.Parameters.AddWithValue("@ClientName", client.ClientName);
                            break;
                        case "clients.billto":
                            if (!string.IsNullOrEmpty(client.BillTo)) cmd.Parameters.AddWithValue("@BillTo", client.BillTo);
                            break;
                        case "clients.billname":
                            if (!string.IsNullOrEmpty(client.BillName)) cmd.Parameters.AddWithValue("@BillName", client.BillName);
                            break;
                        case "clients.billaddress1":
                            if (!string.IsNullOrEmpty(client.BillAddress1)) cmd.Parameters.AddWithValue("@BillAddress1", client.BillAddress1);
                            break;
                        case "clients.billaddress2":
                            if (!string.IsNullOrEmpty(client.BillAddress2)) cmd.Parameters.AddWithValue("@BillAddress2", client.BillAddress2);
                            break;
                        case "clients.billaddress3":
                            if (!string.IsNullOrEmpty(client.BillAddress3)) cmd.Parameters.AddWithValue("@BillAddress3", client.BillAddress3);
                            break;
                        case "clients.billcity":
                            if (!string.IsNullOrEmpty(client.BillCity)) cmd.Parameters.AddWithValue("@BillCity", client.BillCity);
                            break;
                        case "clients.billcounty":
                            if (!string.IsNullOrEmpty(client.BillCounty)) cmd.Parameters.AddWithValue("@BillCounty", client.BillCounty);
                            break;
                        case "clients.billstate":
                            if (!string.IsNullOrEmpty(client.BillState)) cmd.Parameters.AddWithValue("@BillState", client.BillState);
                            break;
                        case "clients.billzip":
                            if (!string.IsNullOrEmpty(client.BillZip)) cmd.Parameters.AddWithValue("@BillZip", client.BillZip);
                            break;
                        case "clients.billcountry":
                            if (!string.IsNullOrEmpty(client.BillCountry)) cmd.Parameters.AddWithValue("@BillCountry", client.BillCountry);
                            break;
                        case "clients.billphone":
                            if (!string.IsNullOrEmpty(client.BillPhone)) cmd.Parameters.AddWithValue("@BillPhone", client.BillPhone);
                            break;
                        case "clients.billfax":
                            if (!string.IsNullOrEmpty(client.BillFax)) cmd.Parameters.AddWithValue("@BillFax", client.BillFax);
                            break;
                        // The parameter names do not follow the property name here: Email goes out
                        // as @BillEmail, and IntegrationID as @BillIntegrationID.
                        case "clients.email":
                            if (!string.IsNullOrEmpty(client.Email)) cmd.Parameters.AddWithValue("@BillEmail", client.Email);
                            break;
                        case "clients.integrationid":
                            if (!string.IsNullOrEmpty(client.IntegrationID)) cmd.Parameters.AddWithValue("@BillIntegrationID", client.IntegrationID);
                            break;
                        case "clients.extrafield1":
                            // Extra field N reads ExtraFields[N - 1]. For example,
                            // "clients.extrafield1" reads index 0, and "clients.extrafield25"
                            // reads index 24.
                            if (!string.IsNullOrEmpty(client.ExtraFields[0])) cmd.Parameters.AddWithValue("@ExtraField1", client.ExtraFields[0]);
                            break;
                        case "clients.extrafield2":
                            if (!string.IsNullOrEmpty(client.ExtraFields[1])) cmd.Parameters.AddWithValue("@ExtraField2", client.ExtraFields[1]);
                            break;
                        case "clients.extrafield3":
                            if (!string.IsNullOrEmpty(client.ExtraFields[2])) cmd.Parameters.AddWithValue("@ExtraField3", client.ExtraFields[2]);
                            break;
                        case "clients.extrafield4":
                            if (!string.IsNullOrEmpty(client.ExtraFields[3])) cmd.Parameters.AddWithValue("@ExtraField4", client.ExtraFields[3]);
                            break;
                        case "clients.extrafield5":
                            if (!string.IsNullOrEmpty(client.ExtraFields[4])) cmd.Parameters.AddWithValue("@ExtraField5", client.ExtraFields[4]);
                            break;
                        case "clients.extrafield6":
                            if (!string.IsNullOrEmpty(client.ExtraFields[5])) cmd.Parameters.AddWithValue("@ExtraField6", client.ExtraFields[5]);
                            break;
                        case "clients.extrafield7":
                            if (!string.IsNullOrEmpty(client.ExtraFields[6])) cmd.Parameters.AddWithValue("@ExtraField7", client.ExtraFields[6]);
                            break;
                        case "clients.extrafield8":
                            if (!string.IsNullOrEmpty(client.ExtraFields[7])) cmd.Parameters.AddWithValue("@ExtraField8", client.ExtraFields[7]);
                            break;
                        case "clients.extrafield9":
                            if (!string.IsNullOrEmpty(client.ExtraFields[8])) cmd.Parameters.AddWithValue("@ExtraField9", client.ExtraFields[8]);
                            break;
                        case "clients.extrafield10":
                            if (!string.IsNullOrEmpty(client.ExtraFields[9])) cmd.Parameters.AddWithValue("@ExtraField10", client.ExtraFields[9]);
                            break;
                        case "clients.extrafield11":
                            if (!string.IsNullOrEmpty(client.ExtraFields[10])) cmd.Parameters.AddWithValue("@ExtraField11", client.ExtraFields[10]);
                            break;
                        case "clients.extrafield12":
                            if (!string.IsNullOrEmpty(client.ExtraFields[11])) cmd.Parameters.AddWithValue("@ExtraField12", client.ExtraFields[11]);
                            break;
                        case "clients.extrafield13":
                            if (!string.IsNullOrEmpty(client.ExtraFields[12])) cmd.Parameters.AddWithValue("@ExtraField13", client.ExtraFields[12]);
                            break;
                        case "clients.extrafield14":
                            // This case takes its index from the STD_LIM_FIELDS constant instead
                            // of a literal. Both the emptiness test and the value use that same
                            // constant.
                            if (!string.IsNullOrEmpty(client.ExtraFields[STD_LIM_FIELDS])) cmd.Parameters.AddWithValue("@ExtraField14", client.ExtraFields[STD_LIM_FIELDS]);
                            break;
                        case "clients.extrafield15":
                            if (!string.IsNullOrEmpty(client.ExtraFields[14])) cmd.Parameters.AddWithValue("@ExtraField15", client.ExtraFields[14]);
                            break;
                        case "clients.extrafield16":
                            if (!string.IsNullOrEmpty(client.ExtraFields[15])) cmd.Parameters.AddWithValue("@ExtraField16", client.ExtraFields[15]);
                            break;
                        case "clients.extrafield17":
                            if (!string.IsNullOrEmpty(client.ExtraFields[16])) cmd.Parameters.AddWithValue("@ExtraField17", client.ExtraFields[16]);
                            break;
                        case "clients.extrafield18":
                            if (!string.IsNullOrEmpty(client.ExtraFields[17])) cmd.Parameters.AddWithValue("@ExtraField18", client.ExtraFields[17]);
                            break;
                        case "clients.extrafield19":
                            if (!string.IsNullOrEmpty(client.ExtraFields[18])) cmd.Parameters.AddWithValue("@ExtraField19", client.ExtraFields[18]);
                            break;
                        case "clients.extrafield20":
                            if (!string.IsNullOrEmpty(client.ExtraFields[19])) cmd.Parameters.AddWithValue("@ExtraField20", client.ExtraFields[19]);
                            break;
                        case "clients.extrafield21":
                            if (!string.IsNullOrEmpty(client.ExtraFields[20])) cmd.Parameters.AddWithValue("@ExtraField21", client.ExtraFields[20]);
                            break;
                        case "clients.extrafield22":
                            if (!string.IsNullOrEmpty(client.ExtraFields[21])) cmd.Parameters.AddWithValue("@ExtraField22", client.ExtraFields[21]);
                            break;
                        case "clients.extrafield23":
                            if (!string.IsNullOrEmpty(client.ExtraFields[22])) cmd.Parameters.AddWithValue("@ExtraField23", client.ExtraFields[22]);
                            break;
                        case "clients.extrafield24":
                            if (!string.IsNullOrEmpty(client.ExtraFields[23])) cmd.Parameters.AddWithValue("@ExtraField24", client.ExtraFields[23]);
                            break;
                        case "clients.extrafield25":
                            if (!string.IsNullOrEmpty(client.ExtraFields[24])) cmd.Parameters.AddWithValue("@ExtraField25", client.ExtraFields[24]);
                            break;
                        // Shipping-address fields send the bit value true instead of a client
                        // value. They are added whenever configured, whatever the client object
                        // holds.
                        case "clientsshipaddresses.name":
                            cmd.Parameters.AddWithValue("@Name", true);
                            break;
                        case "clientsshipaddresses.address1":
                            cmd.Parameters.AddWithValue("@Address1", true);
                            break;
                        case "clientsshipaddresses.address2":
                            cmd.Parameters.AddWithValue("@Address2", true);
                            break;
                        case "clientsshipaddresses.address3":
                            cmd.Parameters.AddWithValue("@Address3", true);
                            break;
                        case "clientsshipaddresses.city":
                            cmd.Parameters.AddWithValue("@City", true);
                            break;
                        case "clientsshipaddresses.county":
                            cmd.Parameters.AddWithValue("@County", true);
                            break;
                        case "clientsshipaddresses.state":
                            cmd.Parameters.AddWithValue("@State", true);
                            break;
                        case "clientsshipaddresses.zip":
                            cmd.Parameters.AddWithValue("@Zip", true);
                            break;
                        case "clientsshipaddresses.country":
                            cmd.Parameters.AddWithValue("@Country", true);
                            break;
                        case "clientsshipaddresses.phone":
                            cmd.Parameters.AddWithValue("@Phone", true);
                            break;
                        case "clientsshipaddresses.fax":
                            cmd.Parameters.AddWithValue("@Fax", true);
                            break;
                        case "clientsshipaddresses.email":
                            cmd.Parameters.AddWithValue("@Email", true);
                            break;
                        case "clientsshipaddresses.integrationid":
                            cmd.Parameters.AddWithValue("@IntegrationID", true);
                            break;
                        case "clientsshipaddresses.extrafield1":
                            cmd.Parameters.AddWithValue("@ExtraShippingField1", true);
                            break;
                        case "clientsshipaddresses.extrafield2":
                            cmd.Parameters.AddWithValue("@ExtraShippingField2", true);
                            break;
                        case "clientsshipaddresses.extrafield3":
                            cmd.Parameters.AddWithValue("@ExtraShippingField3", true);
                            break;
                        case "clientsshipaddresses.extrafield4":
                            cmd.Parameters.AddWithValue("@ExtraShippingField4", true);
                            break;
                        case "clientsshipaddresses.extrafield5":
                            cmd.Parameters.AddWithValue("@ExtraShippingField5", true);
                            break;
                    }
                }

                // Every result row becomes one DuplicateClient, added in the order the procedure
                // returns the rows.
                SqlDataReader r = cmd.ExecuteReader();
                while (r.Read())
                {
                    DuplicateClient d = new DuplicateClient();
                    // The ClientID column is turned into a string and parsed into a Guid.
                    // ClientName and IntegrationID are copied as strings.
                    d.ClientID = new Guid(r["ClientID"].ToString());
                    d.ClientName = r["ClientName"].ToString();
                    d.IntegrationID = r["IntegrationID"].ToString();
                    // The Match column is used as a composite format string, and both {0} and {1}
                    // are filled in below.
                    string match = r["Match"].ToString();
                    // A configured, non-empty AddressReplaceTextForBilling fills both placeholders
                    // with the same text.
                    if (AppConfig.AddressReplaceTextForBilling != null
                        && AppConfig.AddressReplaceTextForBilling.Length > 0)
                    {
                        match = string.Format(match, AppConfig.AddressReplaceTextForBilling,
                            AppConfig.AddressReplaceTextForBilling);
                    }
                    else
                    {
                        // Otherwise the defaults apply. For example, "Same {0} address ({1})"
                        // becomes "Same Billing address (Bill to)".
                        match = string.Format(match, "Billing", "Bill to");
                    }
                    d.Match = match;
                    duplicates.Add(d);
                }

                return duplicates;

            });
        }
        /// <summary>
        /// Saves a client's quote preferences
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="oPreferences"></param>
        public override void SaveClientPreferences(System.Guid ClientID, QuotingPreferences oPreferences)
        {
            // Uses the transactional form: the retry helper supplies both a connection and a
            // transaction, and the lambda passes them on unchanged.
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    SaveClientPreferences(ClientID, oPreferences, conn, trans);
            }));
        }
        /// <summary>
        /// This overload takes a caller's connection and transaction so the save can be part of a
        /// larger unit of work. It is the one the public wrapper calls.
        /// </summary>
        public void SaveClientPreferences(System.Guid ClientID, QuotingPreferences oPreferences, SqlConnection conn, SqlTransaction trans)
        {
            //if we don't have any preferences, we need to delete what's already there
            //(if anything)
            if (!oPreferences.HasData(false))
                DeleteClientPreferences(ClientID, conn, trans);
            else
            {
                //create a blank set to check against
                QuotingPreferences oBlankPreferences = new QuotingPreferences();

                // The same procedure handles both insert and update, keyed on @ClientID.
                using (SqlCommand cmd = new SqlCommand("AddUpdateClientPreferences", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);

                    // Configurator preferences are serialized, compressed with Zip.ZipData, and
                    // sent as @PreferencesXmlComp. A null or empty list sends no such parameter.
                    if (oPreferences.ConfiguratorPreferences != null && oPreferences.ConfiguratorPreferences.Count > 0)
                    {
                        // When AppConfig.CheckForTranslatedPrefsGlobalChanges is set, the list
                        // first goes through TranslatePreferenceList(..., false). The translated
                        // list is what gets serialized, instead of the raw list.
                        if (AppConfig != null && AppConfig.CheckForTranslatedPrefsGlobalChanges)
                            cmd.Parameters.AddWithValue("@PreferencesXmlComp", ZALDETIA.CommonLibrary.Zip.ZipData(QuotingPreferences.TranslatePreferenceList(oPreferences.ConfiguratorPreferences, false).GetSerialization()));
                        else
                            cmd.Parameters.AddWithValue("@PreferencesXmlComp", ZALDETIA.CommonLibrary.Zip.ZipData(oPreferences.ConfiguratorPreferences.GetSerialization()));
                    }

                    // For strings, != compares values, so a disclaimer equal to the blank default
                    // is not sent.
                    if (oPreferences.Disclaimer != oBlankPreferences.Disclaimer)
                        cmd.Parameters.AddWithValue("@Disclaimer", oPreferences.Disclaimer);

                    // The amount and percentage fields follow the same rule. For example, a
                    // MarginPct equal to the blank instance's MarginPct adds no @MarginPct
                    // parameter.
                    if (oPreferences.MarginAmt != oBlankPreferences.MarginAmt)
                        cmd.Parameters.AddWithValue("@MarginAmt", oPreferences.MarginAmt);

                    if (oPreferences.MarginPct != oBlankPreferences.MarginPct)
                        cmd.Parameters.AddWithValue("@MarginPct", oPreferences.MarginPct);

                    if (oPreferences.Tax1 != oBlankPreferences.Tax1)
                        cmd.Parameters.AddWithValue("@Tax1", oPreferences.Tax1);

                    if (oPreferences.Tax2 != oBlankPreferences.Tax2)
                        cmd.Parameters.AddWithValue("@Tax2", oPreferences.Tax2);

                    if (oPreferences.FreightAmt != oBlankPreferences.FreightAmt)
                        cmd.Parameters.AddWithValue("@FreightAmt", oPreferences.FreightAmt);

                    if (oPreferences.FreightPct != oBlankPreferences.FreightPct)
                        cmd.Parameters.AddWithValue("@FreightPct", oPreferences.FreightPct);

                    if (oPreferences.LaborAmt != oBlankPreferences.LaborAmt)
                        cmd.Parameters.AddWithValue("@LaborAmt", oPreferences.LaborAmt);

                    if (oPreferences.LaborPct != oBlankPreferences.LaborPct)
                        cmd.Parameters.AddWithValue("@LaborPct", oPreferences.LaborPct);
                    // The two taxable flags are sent only when they differ from the blank
                    // defaults, so leaving one at its default never adds the parameter.
                    if (oPreferences.LaborTaxable != oBlankPreferences.LaborTaxable)
                        cmd.Parameters.AddWithValue("@LaborTaxable", oPreferences.LaborTaxable);
                    if (oPreferences.FreightTaxable != oBlankPreferences.FreightTaxable)
                        cmd.Parameters.AddWithValue("@FreightTaxable", oPreferences.FreightTaxable);

                    // PricingProfileID follows the same rule: it is sent only when it differs from
                    // a new QuotingPreferences.
                    if (oPreferences.PricingProfileID != oBlankPreferences.PricingProfileID)
                        cmd.Parameters.AddWithValue("@PricingProfileID", oPreferences.PricingProfileID);

                    cmd.ExecuteNonQuery();
                }
            }

            // This runs after both branches. Discount codes are rewritten even when the
            // preferences were deleted for lacking data, and an empty code list clears that
            // context.
            SaveClientDiscountCodes(ClientID, oPreferences.DiscountCodes, ZALDETIA.CommonLibrary.DiscountCodesContext.Quote, conn, trans);


            // Customer list price codes are stored through the same routine under a different
            // DiscountCodesContext. Each context is deleted and rewritten in its own call.
            SaveClientDiscountCodes(ClientID, oPreferences.CustomerListPriceCodes, ZALDETIA.CommonLibrary.DiscountCodesContext.CustomerListPrice, conn, trans);
        }

        /// <summary>
        /// Deletes only client preferences for the specified clientID
        /// </summary>
        /// <param name="ClientID">Client ID to remove related client preferences</param>
        public override void DeleteClientPreferences(System.Guid ClientID)
        {
            // Runs the delete in a fresh connection and transaction from the retry helper.
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    DeleteClientPreferences(ClientID, conn, trans);
                }));
        }

        /// <summary>
        /// Transaction-aware overload. SaveClientPreferences uses it so the delete joins the same
        /// transaction as the discount code writes that follow.
        /// </summary>
        public void DeleteClientPreferences(System.Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DeleteClientPreferences", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ClientID", ClientID);

                // A single procedure call keyed only on @ClientID.
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Saves a collection of discount codes (both customer specific and tiered) for a client
        /// </summary>
        /// <param name="ClientID">the client for whom these codes are associated</param>
        /// <param name="lCodes">the codes</param>
        /// <param name="eDiscountType">type of discount code</param>
        public override void SaveClientDiscountCodes(Guid ClientID, DiscountCodeList lCodes, DiscountCodesContext eDiscountType)
        {
            // Uses the retry helper's transactional form, so the delete and inserts below share
            // one transaction.
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    SaveClientDiscountCodes(ClientID, lCodes, eDiscountType, conn, trans);
                }));
        }

        /// <summary>
        /// Replaces rather than merges. It first deletes the client's codes for eDiscountType, then
        /// calls AddClientDiscountCode once per code. For example, two Quote codes lead to one
        /// delete and two inserts.
        /// </summary>
        private void SaveClientDiscountCodes(Guid ClientID, DiscountCodeList lCodes, DiscountCodesContext eDiscountType, SqlConnection conn, SqlTransaction trans)
        {
            // The delete must come first. Otherwise the inserted codes would sit alongside the old
            // ones for the same type.
            DeleteClientDiscountCodes(ClientID, eDiscountType, conn, trans);
            string sCommand = "AddClientDiscountCode";
            // A separate command is created and disposed for each code. All of them use the same
            // connection and transaction.
            foreach (DiscountCode d in lCodes)
            {
                using (SqlCommand cmd = new SqlCommand(sCommand, conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.AddWithValue("@ClientID", ClientID);
                    // The enum is sent as its integer value, matching how
                    // DeleteClientDiscountCodes passes @DiscountType.
                    cmd.Parameters.AddWithValue("@DiscountType", (int)eDiscountType);
                    // Each row links the client to a discount code by its ID and stores the
                    // percentage held on that code.
                    cmd.Parameters.AddWithValue("@DiscountCodeID", d.ID);
                    cmd.Parameters.AddWithValue("@Percentage", d.Percent);

                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Deletes client discount codes matching the supplied eDiscountType
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="eDiscountType"></param>
        public override void DeleteClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            // Public entry point that runs the delete alone in its own transaction from the retry
            // helper.
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    DeleteClientDiscountCodes(ClientID, eDiscountType, conn, trans);
                }));
        }

        /// <summary>
        /// Public so other transactional code can clear codes as part of its own unit of work.
        /// SaveClientDiscountCodes calls it before inserting.
        /// </summary>
        public void DeleteClientDiscountCodes(Guid ClientID, DiscountCodesContext eDiscountType, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DeleteClientDiscountCodes", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;

                cmd.Parameters.AddWithValue("@ClientID", ClientID);
                // The same integer cast as in the insert path, so the delete targets the context
                // being rewritten.
                cmd.Parameters.AddWithValue("@DiscountType", (int)eDiscountType);

                cmd.ExecuteNonQuery();
            }
        }
        # endregion
        # endregion
        # region Brand related routines

        /// <summary>
        /// Removes every brand link for the client. It is the first step of AddClientsToBrands.
        /// </summary>
        private void DeleteClientsToBrands(Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DeleteClientsToBrands", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;

                cmd.Parameters.AddWithValue("@ClientID", ClientID);

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Removes every brand link for the user. It is the first step of AddUsersToBrands.
        /// </summary>
        private void DeleteUsersToBrands(Guid UserID, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("DeleteUsersToBrands", conn, trans))
            {
                cmd.CommandType = CommandType.StoredProcedure;

                cmd.Parameters.AddWithValue("@UserID", UserID);

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Despite the name, this replaces the client's full brand set. The lambda runs the delete
        /// and the inserts in one transaction supplied by the retry helper.
        /// </summary>
        public override void AddClientsToBrands(Guid ClientID, List<int> lBrands)
        {
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    AddClientsToBrands(ClientID, lBrands, conn, trans);
                }));
        }

        /// <summary>
        /// Delete-then-insert. For example, lBrands {3, 7} gives one DeleteClientsToBrands call and
        /// two AddClientsToBrands calls.
        /// </summary>
        private void AddClientsToBrands(Guid ClientID, List<int> lBrands, SqlConnection conn, SqlTransaction trans)
        {
            DeleteClientsToBrands(ClientID, conn, trans);
            // A null or empty list still runs the delete first, so the client ends with no brand
            // links.
            if (lBrands != null && lBrands.Count > 0)
            {
                foreach (var brandID in lBrands)
                {
                    // One procedure call per brand ID, each with its own command, all on the same
                    // connection and transaction.
                    using (SqlCommand cmd = new SqlCommand("AddClientsToBrands", conn, trans))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@ClientID", ClientID);
                        cmd.Parameters.AddWithValue("@BrandID", brandID);

                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Same replacement pattern as AddClientsToBrands, keyed on a user ID, with the whole
        /// replacement run through the retry helper.
        /// </summary>
        public override void AddUsersToBrands(Guid UserID, List<int> lBrands)
        {
            m_oRetry.ExecuteWithRetry(new Action<SqlConnection, SqlTransaction>((conn, trans) =>
            {
                    AddUsersToBrands(UserID, lBrands, conn, trans);
                }));
        }

        /// <summary>
        /// The existing user-brand links are deleted first. Null or empty lBrands then leaves the
        /// user with none.
        /// </summary>
        private void AddUsersToBrands(Guid UserID, List<int> lBrands, SqlConnection conn, SqlTransaction trans)
        {
            DeleteUsersToBrands(UserID, conn, trans);
            if (lBrands != null && lBrands.Count > 0)
            {
                foreach (var brandID in lBrands)
                {
                    // Each brand ID in the list gets its own AddUsersToBrands call within the
                    // shared transaction.
                    using (SqlCommand cmd = new SqlCommand("AddUsersToBrands", conn, trans))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@UserID", UserID);
                        cmd.Parameters.AddWithValue("@BrandID", brandID);

                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Read-only. It uses the connection-only delegate form, with no transaction.
        /// </summary>
        public override CPBrandList GetCPBrands(bool ActiveBrandsOnly)
        {
            return m_oRetry.ExecuteWithRetry<CPBrandList>(delegate(SqlConnection conn)
            {
                CPBrandList oBrands = new CPBrandList();

                using (SqlCommand cmd = new SqlCommand("GetBaseCPBrandsInformation", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // The flag is sent as a byte: 1 for true, 0 for false.
                    cmd.Parameters.AddWithValue("@ActiveBrandsOnly", Convert.ToByte(ActiveBrandsOnly));

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        // One CPBrand is built per row, and rows are kept in the order returned.
                        while (reader.Read())
                        {
                            CPBrand oBrand = new CPBrand();
                            // Each column is checked for DBNull before conversion. A null column
                            // leaves that CPBrand property at its initial value instead of failing
                            // the conversion.
                            if (reader["BrandID"] != DBNull.Value)
                                oBrand.BrandID = Convert.ToInt32(reader["BrandID"]);
                            if (reader["DisplayName"] != DBNull.Value)
                                oBrand.DisplayName = Convert.ToString(reader["DisplayName"]);
                            if (reader["PKVendorBackendName"] != DBNull.Value)
                                oBrand.PKVendorBackendName = Convert.ToString(reader["PKVendorBackendName"]);
                            oBrands.Add(oBrand);
                        }
                    }
                }

                // The list may be empty if the procedure returns no rows. It is never null.
                return oBrands;

            });
        }
        # endregion
    }
}
