/*
 * Writes a quote's customer, job-site and owner details and its shipping address to SQL Server,
 * and reads back a compressed flag message for a quote. SaveQuoteCustomerProjectInfo builds one
 * stored procedure call. It adds a parameter only for each field that is non-blank after trimming,
 * cutting each to a fixed length, and calls DeleteQuoteCustomerProjectInfo when nothing but
 * @QuoteID was added. SaveQuoteShippingAddress loads any existing QuoteShippingAddress row into a
 * DataSet, overwrites every column it maps (blank input becomes DBNull), and lets a
 * SqlCommandBuilder produce the INSERT or UPDATE. Both savers run on the caller's connection and
 * transaction and commit nothing themselves, while GetQuoteFlagMessage runs on the connection that
 * m_oRetry.ExecuteWithRetry hands it.
 */
using Newtonsoft.Json;
using System;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using System.Linq;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
   public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
   {
        #region Quote Functions

        /// <summary>
        /// Sends a quote's client and project-owner fields to dbo.SaveQuoteCustomerProjectInfo in
        /// one call, or removes the stored info when no field has a value. oQuote must not be null,
        /// because its clientinfo and ProjectOwner are read without a check. Either of those two
        /// may be null, and then its whole group of fields is skipped. A field that is null, empty
        /// or only whitespace is left out of the parameter list, not sent as NULL.
        /// </summary>
        private void SaveQuoteCustomerProjectInfo(clsQuotation oQuote, Guid quoteID,
           SqlConnection pplusConn, SqlTransaction trans)
        {
            // Bound to the caller's connection and transaction so this write commits or rolls back
            // together with the rest of the quote save. No CommandTimeout is set here, so the
            // SqlCommand default applies.
            SqlCommand oCmd = new SqlCommand("dbo.SaveQuoteCustomerProjectInfo", pplusConn, trans);
            oCmd.CommandType = CommandType.StoredProcedure;

            //parameter for quote id
            oCmd.Parameters.AddWithValue("@QuoteID", quoteID);

            //if CustomerProjectInfo exist then save
            if (oQuote.clientinfo != null)
            {
                // Each field follows the same rule: trim, skip if nothing is left, then send at
                // most the first 100 characters. For example, "  12 Oak St  " trims to "12 Oak St"
                // (9 characters) and is sent whole, while a 130-character trimmed address is sent
                // as its first 100 characters.
                if ((oQuote.clientinfo.ShipAddr1 != null) && (oQuote.clientinfo.ShipAddr1.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipAddr1.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@Address1", oQuote.clientinfo.ShipAddr1.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@Address1", oQuote.clientinfo.ShipAddr1.Trim());
                    }
                }

                // Second ship address line, under the same trim-and-skip rule and 100-character
                // cap as the first.
                if ((oQuote.clientinfo.ShipAddr2 != null) && (oQuote.clientinfo.ShipAddr2.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipAddr2.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@Address2", oQuote.clientinfo.ShipAddr2.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@Address2", oQuote.clientinfo.ShipAddr2.Trim());
                    }
                }

                #region AccuZIP Lot field

                // Lot uses the same 100-character cap as the address lines.
                if ((oQuote.clientinfo.Lot != null) && (oQuote.clientinfo.Lot.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.Lot.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@Lot", oQuote.clientinfo.Lot.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@Lot", oQuote.clientinfo.Lot.Trim());
                    }
                }

                #endregion

                // City, state, county, country and postal code below are capped at 50 characters
                // instead of 100. Trimming happens before the length test, so surrounding spaces
                // never count toward the limit.
                if ((oQuote.clientinfo.ShipCity != null) && (oQuote.clientinfo.ShipCity.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipCity.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@City", oQuote.clientinfo.ShipCity.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@City", oQuote.clientinfo.ShipCity.Trim());
                    }
                }

                if ((oQuote.clientinfo.ShipState != null) && (oQuote.clientinfo.ShipState.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipState.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@State", oQuote.clientinfo.ShipState.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@State", oQuote.clientinfo.ShipState.Trim());
                    }
                }

                if ((oQuote.clientinfo.ShipCounty != null) && (oQuote.clientinfo.ShipCounty.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipCounty.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@County", oQuote.clientinfo.ShipCounty.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@County", oQuote.clientinfo.ShipCounty.Trim());
                    }
                }

                // Country and postal code keep the 50-character cap. A 60-character trimmed value
                // is sent as its first 50 characters.
                if ((oQuote.clientinfo.ShipCountry != null) && (oQuote.clientinfo.ShipCountry.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipCountry.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@Country", oQuote.clientinfo.ShipCountry.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@Country", oQuote.clientinfo.ShipCountry.Trim());
                    }
                }

                if ((oQuote.clientinfo.ShipZip != null) && (oQuote.clientinfo.ShipZip.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.ShipZip.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@PostalCode", oQuote.clientinfo.ShipZip.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@PostalCode", oQuote.clientinfo.ShipZip.Trim());
                    }
                }

                // The job name and job address fields return to the 100-character cap used for the
                // ship address lines.
                if ((oQuote.clientinfo.JobName != null) && (oQuote.clientinfo.JobName.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobName.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@JobName", oQuote.clientinfo.JobName.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobName", oQuote.clientinfo.JobName.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobName2 != null) && (oQuote.clientinfo.JobName2.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobName2.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@JobName2", oQuote.clientinfo.JobName2.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobName2", oQuote.clientinfo.JobName2.Trim());
                    }
                }

                // Both job address lines get the same trim, skip-if-blank and 100-character
                // handling.
                if ((oQuote.clientinfo.JobAddress != null) && (oQuote.clientinfo.JobAddress.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobAddress.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@JobAddress", oQuote.clientinfo.JobAddress.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobAddress", oQuote.clientinfo.JobAddress.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobAddress2 != null) && (oQuote.clientinfo.JobAddress2.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobAddress2.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@JobAddress2", oQuote.clientinfo.JobAddress2.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobAddress2", oQuote.clientinfo.JobAddress2.Trim());
                    }
                }

                // Job city, state, zip and every job phone and fax field use the 50-character cap.
                if ((oQuote.clientinfo.JobCity != null) && (oQuote.clientinfo.JobCity.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobCity.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobCity", oQuote.clientinfo.JobCity.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobCity", oQuote.clientinfo.JobCity.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobState != null) && (oQuote.clientinfo.JobState.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobState.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobState", oQuote.clientinfo.JobState.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobState", oQuote.clientinfo.JobState.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobZip != null) && (oQuote.clientinfo.JobZip.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobZip.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobZip", oQuote.clientinfo.JobZip.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobZip", oQuote.clientinfo.JobZip.Trim());
                    }
                }

                // The phone variants (phone, business phone, mobile phone, each with a "2"
                // companion) each map to their own parameter. Any of them can be present or absent
                // independently.
                if ((oQuote.clientinfo.JobPhone != null) && (oQuote.clientinfo.JobPhone.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobPhone.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobPhone", oQuote.clientinfo.JobPhone.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobPhone", oQuote.clientinfo.JobPhone.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobBusinessPhone != null) && (oQuote.clientinfo.JobBusinessPhone.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobBusinessPhone.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobBusinessPhone", oQuote.clientinfo.JobBusinessPhone.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobBusinessPhone", oQuote.clientinfo.JobBusinessPhone.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobBusinessPhone2 != null) && (oQuote.clientinfo.JobBusinessPhone2.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobBusinessPhone2.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobBusinessPhone2", oQuote.clientinfo.JobBusinessPhone2.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobBusinessPhone2", oQuote.clientinfo.JobBusinessPhone2.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobMobilePhone != null) && (oQuote.clientinfo.JobMobilePhone.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobMobilePhone.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobMobilePhone", oQuote.clientinfo.JobMobilePhone.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobMobilePhone", oQuote.clientinfo.JobMobilePhone.Trim());
                    }
                }

                if ((oQuote.clientinfo.JobMobilePhone2 != null) && (oQuote.clientinfo.JobMobilePhone2.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobMobilePhone2.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobMobilePhone2", oQuote.clientinfo.JobMobilePhone2.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobMobilePhone2", oQuote.clientinfo.JobMobilePhone2.Trim());
                    }
                }

                // Fax keeps the 50-character cap, matching the phone fields.
                if ((oQuote.clientinfo.JobFax != null) && (oQuote.clientinfo.JobFax.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobFax.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@JobFax", oQuote.clientinfo.JobFax.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobFax", oQuote.clientinfo.JobFax.Trim());
                    }
                }

                // Job email is the one contact field here capped at 100 rather than 50.
                if ((oQuote.clientinfo.JobEmail != null) && (oQuote.clientinfo.JobEmail.Trim().Length > 0))
                {
                    if (oQuote.clientinfo.JobEmail.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@JobEmail", oQuote.clientinfo.JobEmail.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@JobEmail", oQuote.clientinfo.JobEmail.Trim());
                    }
                }
            } // if (oQuote.clientinfo != null)


            // SET OWNER INFO
            if (oQuote.ProjectOwner != null)
            {
                //parse the ownername into first and last
                if ((oQuote.ProjectOwner.ShipName != null) && (oQuote.ProjectOwner.ShipName.Length > 0))
                {
                    // The owner name is split on single spaces: the first token becomes the first
                    // name and all later tokens form the last name. The enclosing check measures
                    // the untrimmed name, so a name made only of spaces still reaches this point.
                    // It trims to "" and splits into one empty token, so an empty @OwnerFirstName
                    // is sent.
                    string[] sArray = oQuote.ProjectOwner.ShipName.Trim().Split(' ');

                    if ((sArray != null) && (sArray.Length > 0))
                    {
                        // The first token is trimmed and capped at 50 characters before being sent
                        // as the first name.
                        if (sArray[0].Trim().Length > 50)
                        {
                            oCmd.Parameters.AddWithValue("@OwnerFirstName", sArray[0].Trim().Substring(0, 50));
                        }
                        else
                        {
                            oCmd.Parameters.AddWithValue("@OwnerFirstName", sArray[0].Trim());
                        }
                    }

                    // A last name is sent only when the name has at least two tokens. A one-word
                    // name sends no @OwnerLastName parameter at all.
                    if (sArray.Length > 1)
                    {
                        string sLast = "";
                        // Tokens are joined with no separator. For example, "Mary Ann Smith" gives
                        // first name "Mary" and last name "AnnSmith". Empty tokens from doubled
                        // spaces add nothing: "John  Smith" gives "Smith".
                        for (int i = 1; i < sArray.Length; i++)
                        {
                            sLast += sArray[i].Trim();
                        }

                        // The joined last name is capped at 50 characters after joining, so a long
                        // multi-part surname is cut at that length.
                        if (sLast.Length > 50)
                        {
                            oCmd.Parameters.AddWithValue("@OwnerLastName", sLast.Substring(0, 50));
                        }
                        else
                        {
                            oCmd.Parameters.AddWithValue("@OwnerLastName", sLast);
                        }
                    }

                } // if( projectOwner.Name != null

                // Owner phone is trimmed and capped at 50 characters, owner email at 100, and
                // salutation at 10.
                if ((oQuote.ProjectOwner.ShipPhone != null) && (oQuote.ProjectOwner.ShipPhone.Trim().Length > 0))
                {
                    if (oQuote.ProjectOwner.ShipPhone.Trim().Length > 50)
                    {
                        oCmd.Parameters.AddWithValue("@OwnerPhone", oQuote.ProjectOwner.ShipPhone.Trim().Substring(0, 50));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@OwnerPhone", oQuote.ProjectOwner.ShipPhone.Trim());
                    }
                }

                if ((oQuote.ProjectOwner.ShipEmail != null) && (oQuote.ProjectOwner.ShipEmail.Trim().Length > 0))
                {
                    if (oQuote.ProjectOwner.ShipEmail.Trim().Length > 100)
                    {
                        oCmd.Parameters.AddWithValue("@OwnerEmail", oQuote.ProjectOwner.ShipEmail.Trim().Substring(0, 100));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@OwnerEmail", oQuote.ProjectOwner.ShipEmail.Trim());
                    }
                }

                // Salutation has the smallest cap in this method. "Professor Dr." (13 characters)
                // would be sent as "Professor " (10 characters).
                if ((oQuote.ProjectOwner.ShipSalutation != null) && (oQuote.ProjectOwner.ShipSalutation.Trim().Length > 0))
                {
                    if (oQuote.ProjectOwner.ShipSalutation.Trim().Length > 10)
                    {
                        oCmd.Parameters.AddWithValue("@OwnerSalutation", oQuote.ProjectOwner.ShipSalutation.Trim().Substring(0, 10));
                    }
                    else
                    {
                        oCmd.Parameters.AddWithValue("@OwnerSalutation", oQuote.ProjectOwner.ShipSalutation.Trim());
                    }
                }

            }

            // If any data were set, then excute the database command.
            if (oCmd.Parameters.Count > 1)
            {
                // @QuoteID is always added, so a count above 1 means at least one real field was
                // supplied and the procedure is executed. Otherwise, including when both
                // clientinfo and ProjectOwner are null or every field is blank, the existing
                // customer project info for the quote is deleted instead.
                oCmd.ExecuteNonQuery();
            }
            else
            {
                // If there is no data to set, then delete all quote customer project info.
                DeleteQuoteCustomerProjectInfo(quoteID, pplusConn, trans);
            }

        }

        /// <summary>
        /// Writes one QuoteShippingAddress row for the quote, updating the existing row or
        /// inserting a new one, on the caller's connection and transaction. quoteShippingInfo is
        /// read without a null check, so it must be supplied, while projectOwner is tested before
        /// use. Unlike SaveQuoteCustomerProjectInfo, every mapped column is assigned on each call,
        /// so a blank input field clears a previously stored value to DBNull. Most text fields are
        /// measured without trimming.
        /// </summary>
        private void SaveQuoteShippingAddress(QuoteShippingInfo quoteShippingInfo, ClientsStruct projectOwner,
           Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // SELECT * returns every column of the row so the command builder can derive INSERT
            // and UPDATE statements covering all of them. The builder needs the result to include
            // the table's key columns to build an UPDATE.
            string sSqlStatement = "Select * from QuoteShippingAddress where QuoteID = @QuoteID";
            SqlCommand oCmd = new SqlCommand(sSqlStatement, pplusConn, trans);

            // The parameter is typed explicitly as UniqueIdentifier rather than inferred from the
            // value.
            SqlParameter paraQuoteID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            paraQuoteID.Value = quoteID;
            oCmd.Parameters.Add(paraQuoteID);

            // CommandTimeOut is a member of the class. It is set on this SELECT command.
            oCmd.CommandTimeout = CommandTimeOut;
            oCmd.CommandType = CommandType.Text;

            SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
            DataSet ds = new DataSet();

            // The builder attaches itself to the adapter and generates the INSERT and UPDATE
            // commands that oAdapter.Update uses at the end of this method.
            SqlCommandBuilder builder = new SqlCommandBuilder(oAdapter);
            // AddWithKey loads the key information into the DataTable schema along with the
            // columns, so the filled table knows which columns identify the row.
            oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            // Fill creates the table with its schema even when no row matches. That is why NewRow
            // below still works for a quote that has no shipping address yet.
            oAdapter.Fill(ds, "QuoteShippingAddress");

            DataRow dr;
            bool isOldRow = false;

            //check for an existing shipping address row
            if (ds.Tables[0].Rows.Count > 0)
            {
                // Only the first matching row is edited. Changing its fields marks it Modified, so
                // Update issues an UPDATE for it.
                isOldRow = true;
                dr = ds.Tables[0].Rows[0];
            }
            else
            {
                // A new row is detached until it is added to the table near the end of this
                // method. QuoteID is set here because no other step assigns it.
                dr = ds.Tables[0].NewRow();
                dr["QuoteID"] = quoteID;
                isOldRow = false;
            }

            //QuoteShippingAddress.Name
            if ((quoteShippingInfo.Name != null) && (quoteShippingInfo.Name.Length > 0))
            {

                // The length test uses the raw, untrimmed value, so spaces count toward the
                // 100-character cap and a whitespace-only name is stored as it is, not as DBNull.
                if (quoteShippingInfo.Name.Length > 100)
                {
                    dr["Name"] = quoteShippingInfo.Name.Substring(0, 100);
                }
                else
                {
                    dr["Name"] = quoteShippingInfo.Name;
                }
            }
            else
            {
                dr["Name"] = DBNull.Value;
            }


            //QuoteShippingAddress.Address1
            if ((quoteShippingInfo.Address1 != null) && (quoteShippingInfo.Address1.Length > 0))
            {

                if (quoteShippingInfo.Address1.Length > 100)
                {
                    dr["Address1"] = quoteShippingInfo.Address1.Substring(0, 100);
                }
                else
                {
                    dr["Address1"] = quoteShippingInfo.Address1;
                }
            }
            else
            {
                dr["Address1"] = DBNull.Value;
            }

            //QuoteShippingAddress.Address2
            if ((quoteShippingInfo.Address2 != null) && (quoteShippingInfo.Address2.Length > 0))
            {

                if (quoteShippingInfo.Address2.Length > 100)
                {
                    dr["Address2"] = quoteShippingInfo.Address2.Substring(0, 100);
                }
                else
                {
                    dr["Address2"] = quoteShippingInfo.Address2;
                }
            }
            else
            {
                dr["Address2"] = DBNull.Value;
            }

            //QuoteShippingAddress.Address3
            if ((quoteShippingInfo.Address3 != null) && (quoteShippingInfo.Address3.Length > 0))
            {

                if (quoteShippingInfo.Address3.Length > 100)
                {
                    dr["Address3"] = quoteShippingInfo.Address3.Substring(0, 100);
                }
                else
                {
                    dr["Address3"] = quoteShippingInfo.Address3;
                }
            }
            else
            {
                dr["Address3"] = DBNull.Value;
            }

            #region AccuZIP lot field

            // Lot is copied whole with no length cap. Null or empty becomes DBNull.
            if (!string.IsNullOrEmpty(quoteShippingInfo.Lot))
            {
                dr["Lot"] = quoteShippingInfo.Lot;
            }
            else
            {
                dr["Lot"] = DBNull.Value;
            }

            #endregion

            //QuoteShippingAddress.City
            if ((quoteShippingInfo.City != null) && (quoteShippingInfo.City.Length > 0))
            {

                // City, state, country, county and postal code are capped at 50 characters. For
                // example, a 64-character city is stored as its first 50 characters.
                if (quoteShippingInfo.City.Length > 50)
                {
                    dr["City"] = quoteShippingInfo.City.Substring(0, 50);
                }
                else
                {
                    dr["City"] = quoteShippingInfo.City;
                }
            }
            else
            {
                dr["City"] = DBNull.Value;
            }

            //QuoteShippingAddress.State
            if ((quoteShippingInfo.State != null) && (quoteShippingInfo.State.Length > 0))
            {

                if (quoteShippingInfo.State.Length > 50)
                {
                    dr["State"] = quoteShippingInfo.State.Substring(0, 50);
                }
                else
                {
                    dr["State"] = quoteShippingInfo.State;
                }
            }
            else
            {
                dr["State"] = DBNull.Value;
            }

            //QuoteShippingAddress.Country
            if ((quoteShippingInfo.Country != null) && (quoteShippingInfo.Country.Length > 0))
            {

                if (quoteShippingInfo.Country.Length > 50)
                {
                    dr["Country"] = quoteShippingInfo.Country.Substring(0, 50);
                }
                else
                {
                    dr["Country"] = quoteShippingInfo.Country;
                }
            }
            else
            {
                dr["Country"] = DBNull.Value;
            }

            //QuoteShippingAddress.County
            if ((quoteShippingInfo.County != null) && (quoteShippingInfo.County.Length > 0))
            {

                if (quoteShippingInfo.County.Length > 50)
                {
                    dr["County"] = quoteShippingInfo.County.Substring(0, 50);
                }
                else
                {
                    dr["County"] = quoteShippingInfo.County;
                }
            }
            else
            {
                dr["County"] = DBNull.Value;
            }

            //QuoteShippingAddress.PostalCode
            if ((quoteShippingInfo.PostalCode != null) && (quoteShippingInfo.PostalCode.Length > 0))
            {

                // Postal code uses the same 50-character cap and DBNull-on-blank handling as the
                // other locality fields.
                if (quoteShippingInfo.PostalCode.Length > 50)
                {
                    dr["PostalCode"] = quoteShippingInfo.PostalCode.Substring(0, 50);
                }
                else
                {
                    dr["PostalCode"] = quoteShippingInfo.PostalCode;
                }
            }
            else
            {
                dr["PostalCode"] = DBNull.Value;
            }


            //QuoteShippingAddress.Phone
            if ((quoteShippingInfo.Phone != null) && (quoteShippingInfo.Phone.Length > 0))
            {

                // Phone, mobile phone and fax are capped at 50 characters.
                if (quoteShippingInfo.Phone.Length > 50)
                {
                    dr["Phone"] = quoteShippingInfo.Phone.Substring(0, 50);
                }
                else
                {
                    dr["Phone"] = quoteShippingInfo.Phone;
                }
            }
            else
            {
                dr["Phone"] = DBNull.Value;
            }

            //QuoteShippingAddress.MobilePhone
            if ((quoteShippingInfo.MobilePhone != null) && (quoteShippingInfo.MobilePhone.Length > 0))
            {

                if (quoteShippingInfo.MobilePhone.Length > 50)
                {
                    dr["MobilePhone"] = quoteShippingInfo.MobilePhone.Substring(0, 50);
                }
                else
                {
                    dr["MobilePhone"] = quoteShippingInfo.MobilePhone;
                }
            }
            else
            {
                dr["MobilePhone"] = DBNull.Value;
            }


            //QuoteShippingAddress.Email
            if ((quoteShippingInfo.Email != null) && (quoteShippingInfo.Email.Length > 0))
            {

                // Email allows 200 characters, twice the limit used for emails in
                // SaveQuoteCustomerProjectInfo.
                if (quoteShippingInfo.Email.Length > 200)
                {
                    dr["Email"] = quoteShippingInfo.Email.Substring(0, 200);
                }
                else
                {
                    dr["Email"] = quoteShippingInfo.Email;
                }
            }
            else
            {
                dr["Email"] = DBNull.Value;
            }

            //QuoteShippingAddress.Fax
            if ((quoteShippingInfo.Fax != null) && (quoteShippingInfo.Fax.Length > 0))
            {

                if (quoteShippingInfo.Fax.Length > 50)
                {
                    dr["Fax"] = quoteShippingInfo.Fax.Substring(0, 50);
                }
                else
                {
                    dr["Fax"] = quoteShippingInfo.Fax;
                }
            }
            else
            {
                dr["Fax"] = DBNull.Value;
            }

            //QuoteShippingAddress.ClientShippingRecordID
            if (quoteShippingInfo.ClientShippingRecordID != Guid.Empty)
            {
                // Guid.Empty is treated as "no linked client shipping record" and stored as DBNull
                // rather than as an all-zero identifier.
                dr["ClientShippingRecordID"] = quoteShippingInfo.ClientShippingRecordID;
            }
            else
            {
                dr["ClientShippingRecordID"] = DBNull.Value;
            }

            //QuoteShippingAddress.AddressOverride
            dr["AddressOverride"] = Convert.ToInt32(quoteShippingInfo.AddressOverride);

            //QuoteShippingAddress.CustomField1
            if ((quoteShippingInfo.CustomField1 != null) && (quoteShippingInfo.CustomField1.Length > 0))
            {

                // The three custom fields are copied without any length cap. Null or empty becomes
                // DBNull.
                dr["CustomField1"] = quoteShippingInfo.CustomField1;

            }
            else
            {
                dr["CustomField1"] = DBNull.Value;
            }

            //QuoteShippingAddress.CustomField2
            if ((quoteShippingInfo.CustomField2 != null) && (quoteShippingInfo.CustomField2.Length > 0))
            {
                dr["CustomField2"] = quoteShippingInfo.CustomField2;

            }
            else
            {
                dr["CustomField2"] = DBNull.Value;
            }

            //QuoteShippingAddress.CustomField3
            if ((quoteShippingInfo.CustomField3 != null) && (quoteShippingInfo.CustomField3.Length > 0))
            {
                dr["CustomField3"] = quoteShippingInfo.CustomField3;

            }
            else
            {
                dr["CustomField3"] = DBNull.Value;
            }


            //QuoteShippingAddress.OwnerFirstName and QuoteShippingAddress.OwnerLastName
            if ((projectOwner != null) && (projectOwner.ShipName != null) && (projectOwner.ShipName.Length > 0))
            {
                //Split name by space
                string[] nameArray = projectOwner.ShipName.Trim().Split(' ');
                // The switch is on the number of space-separated tokens after trimming. Doubled
                // spaces create empty tokens that still count, so "John  Smith" has three tokens
                // and goes to the default branch.
                switch (nameArray.Length)
                {
                    case 0:
                        break;

                    // With a single part, OwnerLastName is written as DBNull, so an earlier
                    // stored last name is cleared.
                    case 1:
                        if (nameArray[0].Trim().Length > 50)
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim().Substring(0, 50);
                        }
                        else
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim();
                        }
                        dr["OwnerLastName"] = DBNull.Value;
                        break;

                    // With exactly two tokens, each becomes first and last name respectively, each
                    // trimmed and capped at 50 characters. For example, "John Smith" gives "John"
                    // and "Smith".
                    case 2:
                        if (nameArray[0].Trim().Length > 50)
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim().Substring(0, 50);
                        }
                        else
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim();
                        }

                        if (nameArray[1].Trim().Length > 50)
                        {
                            dr["OwnerLastName"] = nameArray[1].Trim().Substring(0, 50);
                        }
                        else
                        {
                            dr["OwnerLastName"] = nameArray[1].Trim();
                        }
                        break;

                    // With three or more tokens, the first token is the first name and all the
                    // rest are joined with no separator, giving the same result as
                    // SaveQuoteCustomerProjectInfo. For example, "Mary Ann Smith" gives "Mary" and
                    // "AnnSmith", and "John  Smith" gives "John" and "Smith".
                    default:
                        if (nameArray[0].Trim().Length > 50)
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim().Substring(0, 50);
                        }
                        else
                        {
                            dr["OwnerFirstName"] = nameArray[0].Trim();
                        }

                        string tempStr = "";
                        for (int i = 1; i < nameArray.Length; i++)
                        {
                            tempStr += nameArray[i].Trim();
                        }

                        // The cap is applied to the joined string, so the combined last name never
                        // exceeds 50 characters.
                        if (tempStr.Length > 50)
                        {
                            dr["OwnerLastName"] = tempStr.Substring(0, 50);
                        }
                        else
                        {
                            dr["OwnerLastName"] = tempStr;
                        }

                        break;
                }//end switch
            } //end if owner info exists
            else
            {
                // With no owner or no owner name, both name columns are cleared, so an existing
                // row loses any names stored earlier.
                dr["OwnerFirstName"] = DBNull.Value;
                dr["OwnerLastName"] = DBNull.Value;
            }

            // Only a newly created row needs adding. A row loaded by Fill already belongs to the
            // table, and adding it again would throw.
            if (!isOldRow)
            {
                ds.Tables[0].Rows.Add(dr);
            }
            // Update sends an INSERT for an added row or an UPDATE for a modified one, using the
            // commands the SqlCommandBuilder generated from the SELECT.
            oAdapter.Update(ds, "QuoteShippingAddress");
        }

        /// <summary>
        /// Get the flag message for component of a specific quote from database.
        /// </summary>
        /// <param name="quoteID"></param>
        /// <returns></returns>
        private string GetQuoteFlagMessage(Guid quoteID)
        {
            // Runs on the connection supplied by m_oRetry.ExecuteWithRetry, not on any caller
            // transaction, and returns the lambda's result. The lambda builds its result only from
            // local state, so running it again yields the same outcome.
            return m_oRetry.ExecuteWithRetry(con =>
            {
                // Stays "" when the quote has no QuoteFlagMessage row, so callers get an empty
                // string rather than null in that case.
                string flagMessage = "";
                using (SqlCommand cmd1 = new SqlCommand("select FlagMessageComp from QuoteFlagMessage where quoteid = @QuoteID", con))
                {
                    cmd1.Parameters.AddWithValue("@QuoteID", quoteID);
                    using (SqlDataReader reader = cmd1.ExecuteReader())
                    {
                        // Only the first returned row is read. Any further rows for the same quote
                        // are ignored.
                        if (reader.Read())
                        {
                            // The column is cast to byte[] and decompressed with Zip.UnZipData. A
                            // NULL column value arrives as DBNull, and the cast then throws
                            // InvalidCastException.
                            flagMessage = (ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])reader[0]));
                        }
                    }
                }
                return flagMessage;
            });
        }

        #endregion

    } // End of Parent Class RemoteDataAccessSQL
} //End of Namespace
