/*
 * Loads and saves a quote's order-verification fields through the LoadCustomOrderVerification and
 * SaveCustomOrderVerification stored procedures, and reads extra per-quote values from Quotes2. A
 * save can also email the quote's sales rep when verification is newly completed. It also reads
 * and writes rows of CustomSetupCharges, optionally forwarding each save as a JSON update message,
 * and reads client shipping addresses. The verification load turns database NULLs into
 * DateTime.MinValue, empty strings or 0, and the save turns those same values back into NULL.
 * Public methods run their SQL through m_oRetry.ExecuteWithRetry, while the private quote helpers
 * use the connection or transaction the caller passes in.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Globalization;
using System.Text.RegularExpressions;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using Newtonsoft.Json;
using IDataAccess = ZALDETIA.IDataAccess;
using static Newtonsoft.Json.JsonConvert;

namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
{
    /// <summary>
    /// Reads only the first row from the stored procedure. If no row comes back, every
    /// OrderVerificationFields value keeps whatever the quote already held.
    /// </summary>
    private void LoadCustomVerificationFields(clsQuotation quote, SqlConnection oConn)
    {
        using var sqlCommand = new SqlCommand("LoadCustomOrderVerification", oConn);
        sqlCommand.CommandType = CommandType.StoredProcedure;
        sqlCommand.CommandTimeout = CommandTimeOut;
        sqlCommand.Parameters.AddWithValue("@quoteID", quote.QuotationID);
        using var sqlDataReader = sqlCommand.ExecuteReader();
        if (sqlDataReader.Read())
        {
            // Formatting the value to "yyyy-MM-dd HH:mm:ss" and parsing it back drops anything
            // below whole seconds, so 10:15:30.750 becomes 10:15:30.
            if (sqlDataReader["verificationCompleteDate"] != DBNull.Value)
                quote.OrderVerificationFields.VerificationCompleteDate = DateTime.ParseExact(((DateTime)sqlDataReader["verificationCompleteDate"]).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            else
                quote.OrderVerificationFields.VerificationCompleteDate = DateTime.MinValue;
            // Here the round trip uses "yyyy-MM-dd" alone, so only the calendar day is kept and
            // the time becomes midnight. The same holds for the installation start and end dates
            // further down.
            if (sqlDataReader["verificationCompleteEmailDate"] != DBNull.Value)
                quote.OrderVerificationFields.VerificationCompleteEmailDate = DateTime.ParseExact(((DateTime)sqlDataReader["verificationCompleteEmailDate"]).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture);
            else
                quote.OrderVerificationFields.VerificationCompleteEmailDate = DateTime.MinValue;
            if (sqlDataReader["verificationDate"] != DBNull.Value)
                quote.OrderVerificationFields.VerificationDate = DateTime.ParseExact(((DateTime)sqlDataReader["verificationDate"]).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
            else
                quote.OrderVerificationFields.VerificationDate = DateTime.MinValue;
            if (sqlDataReader["verifierName"] != DBNull.Value)
                quote.OrderVerificationFields.VerifierName = sqlDataReader["verifierName"].ToString();
            else
                quote.OrderVerificationFields.VerifierName = string.Empty;
            // The column value is turned into text and then parsed as an int, so a NULL ends up as
            // 0. SaveCustomOrderVerificationFields sends 0 back to the database as NULL.
            if (sqlDataReader["incidentID"] != DBNull.Value)
                quote.OrderVerificationFields.IncidentID = int.Parse(sqlDataReader["incidentID"].ToString());
            else
                quote.OrderVerificationFields.IncidentID = 0;
            if (sqlDataReader["incidentNumber"] != DBNull.Value)
                quote.OrderVerificationFields.IncidentNumber = sqlDataReader["incidentNumber"].ToString();
            else
                quote.OrderVerificationFields.IncidentNumber = string.Empty;
            if (sqlDataReader["VerificationStatus"] != DBNull.Value)
                quote.OrderVerificationFields.VerificationStatus = sqlDataReader["VerificationStatus"].ToString();
            else
                quote.OrderVerificationFields.VerificationStatus = string.Empty;
            // The null test uses "InstallationStartDate" and the read uses
            // "installationStartDate". Both resolve to the same column because SqlDataReader's
            // name lookup falls back to a case-insensitive match.
            if (sqlDataReader["InstallationStartDate"] != DBNull.Value)
                quote.OrderVerificationFields.InstallationStartDate = DateTime.ParseExact(((DateTime)sqlDataReader["installationStartDate"]).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture);
            else
                quote.OrderVerificationFields.InstallationStartDate = DateTime.MinValue;
            if (sqlDataReader["InstallationEndDate"] != DBNull.Value)
                quote.OrderVerificationFields.InstallationEndDate = DateTime.ParseExact(((DateTime)sqlDataReader["installationEndDate"]).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture);
            else
                quote.OrderVerificationFields.InstallationEndDate = DateTime.MinValue;
            if (sqlDataReader["InstallationStatus"] != DBNull.Value)
                quote.OrderVerificationFields.InstallationStatus = sqlDataReader["InstallationStatus"].ToString();
            else
                quote.OrderVerificationFields.InstallationStatus = string.Empty;
            if (sqlDataReader["InstallDuration"] != DBNull.Value)
                quote.OrderVerificationFields.InstallDuration = sqlDataReader["InstallDuration"].ToString();
            else
                quote.OrderVerificationFields.InstallDuration = string.Empty;
            if (sqlDataReader["InstallCrew"] != DBNull.Value)
                quote.OrderVerificationFields.InstallCrew = sqlDataReader["InstallCrew"].ToString();
            else
                quote.OrderVerificationFields.InstallCrew = string.Empty;
        }
    }

    /// <summary>
    /// Columns are read by position, so the order of the SELECT list must match the order of the
    /// reads below.
    /// </summary>
    private void LoadQuotes2Fields(clsQuotation quote, SqlConnection oConn)
    {
        using var sqlCommand = new SqlCommand("SELECT HashCodeTypeVersion,MyBuildTokenId,PriceLockExpiration,PriceLockReference,WebCustomerID,PricingProfileID FROM Quotes2 WHERE QuoteID = @QuoteID", oConn);
        sqlCommand.CommandTimeout = CommandTimeOut;
        sqlCommand.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
        using var sqlDataReader = sqlCommand.ExecuteReader();
        if (sqlDataReader.Read())
        {
            // num moves forward one column per read: 0 is the hash version, 1 the build token, 2
            // and 3 the price-lock dates, 4 the web customer and 5 the pricing profile.
            var num = 0;
            var obj = sqlDataReader[num++];
            // A NULL hash version, like a missing Quotes2 row, falls back to
            // OriginalWithIncorrectDouble. Any other stored integer is cast directly to the enum.
            if (obj == DBNull.Value)
                quote.HashCodeTypeVersion = QuoteHashCodeTypeVersion.OriginalWithIncorrectDouble;
            else
                quote.HashCodeTypeVersion = (QuoteHashCodeTypeVersion)Convert.ToInt32(obj);
            var value = sqlDataReader[num++];
            // Apart from the hash version, a NULL column leaves the quote's current value as it is
            // rather than clearing it.
            if (value != DBNull.Value)
                quote.MyBuildTokenId = (Guid)value;
            var expiration = sqlDataReader[num++];
            if (expiration != DBNull.Value)
                quote.PriceLockExpiration = Convert.ToDateTime(expiration);
            var obj2 = sqlDataReader[num++];
            if (obj2 != DBNull.Value)
                quote.PriceLockReference = Convert.ToDateTime(obj2);
            var obj3 = sqlDataReader[num++];
            if (obj3 != DBNull.Value)
                quote.WebCustomerID = Convert.ToInt32(obj3);
            var obj4 = sqlDataReader[num++];
            // The stored profile is applied only when the quote's PricingProfileID is zero or
            // below. A positive profile already on the quote is kept, so a value of 7 on the quote
            // stays 7 whatever Quotes2 holds.
            if (obj4 != DBNull.Value && quote.PricingProfileID is <= 0)
                quote.PricingProfileID = Convert.ToInt32(obj4);
        }
        else
        {
            // If the quote has no Quotes2 row, only the hash version is set, and it gets the same
            // fallback as a NULL column.
            quote.HashCodeTypeVersion = QuoteHashCodeTypeVersion.OriginalWithIncorrectDouble;
        }
    }

    /// <summary>
    /// Runs inside the caller's transaction, so the read of the stored email date and the write
    /// below see the same uncommitted state. flag records whether a completion email should go out
    /// after the save.
    /// </summary>
    private void SaveCustomOrderVerificationFields(clsQuotation quote, SqlConnection pplusConn, SqlTransaction trans)
    {
        var flag = false;
        if (quote.OrderVerificationFields.VerificationCompleteDate > DateTime.MinValue)
        {
            // dateTime stays DateTime.MinValue when no row or no stored email date exists. The
            // comparison below treats that case as "never emailed".
            var dateTime = DateTime.MinValue;
            using (var sqlCommand = new SqlCommand("LoadCustomOrderVerification", pplusConn, trans))
            {
                sqlCommand.CommandType = CommandType.StoredProcedure;
                sqlCommand.CommandTimeout = CommandTimeOut;
                sqlCommand.Parameters.AddWithValue("@quoteID", quote.QuotationID);
                using (var sqlDataReader = sqlCommand.ExecuteReader())
                {
                    if (sqlDataReader.Read() && sqlDataReader["VerificationCompleteEmailDate"] != DBNull.Value)
                        dateTime = DateTime.ParseExact(((DateTime)sqlDataReader["VerificationCompleteEmailDate"]).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture);
                }

                // An email is due when none was recorded, or when the recorded email day is
                // earlier than the completion day. For example, email on day 3 and completion on
                // day 5 sets the email date to the completion date and sends. A completion again
                // on day 3 keeps the stored day 3 and sends nothing.
                if (dateTime.Date == DateTime.MinValue.Date || dateTime.Date < quote.OrderVerificationFields.VerificationCompleteDate.Date)
                {
                    quote.OrderVerificationFields.VerificationCompleteEmailDate = quote.OrderVerificationFields.VerificationCompleteDate;
                    flag = true;
                }
                else
                {
                    quote.OrderVerificationFields.VerificationCompleteEmailDate = dateTime;
                }
            }
        }
        else
        {
            // Without a completion date, the email date is cleared, so it is written as NULL
            // below.
            quote.OrderVerificationFields.VerificationCompleteEmailDate = DateTime.MinValue;
        }

        // DateTime.MinValue lies before the earliest value SQL Server's datetime type can hold.
        // Any date at or before SqlDateTime.MinValue is therefore sent as NULL. This also covers
        // the MinValue values that LoadCustomVerificationFields uses for NULL.
        var minValue = (DateTime)SqlDateTime.MinValue;
        var flag2 = quote.OrderVerificationFields.VerificationDate <= minValue;
        var flag3 = quote.OrderVerificationFields.VerificationCompleteDate <= minValue;
        var flag4 = quote.OrderVerificationFields.VerificationCompleteEmailDate <= minValue;
        var flag5 = quote.OrderVerificationFields.InstallationStartDate <= minValue;
        var flag6 = quote.OrderVerificationFields.InstallationEndDate <= minValue;
        using (var sqlCommand = new SqlCommand("SaveCustomOrderVerification", pplusConn, trans))
        {
            sqlCommand.CommandType = CommandType.StoredProcedure;
            sqlCommand.CommandTimeout = CommandTimeOut;
            sqlCommand.Parameters.AddWithValue("@quoteID", quote.QuotationID);
            // VerifierName is read for its Length, so it must be non-null. It is cut to 50
            // characters, and an empty name is sent as an empty string rather than NULL.
            sqlCommand.Parameters.AddWithValue("@verifierName", quote.OrderVerificationFields.VerifierName.Length > 50 ? quote.OrderVerificationFields.VerifierName.Substring(0, 50) : quote.OrderVerificationFields.VerifierName);
            // Each date goes through the same format-and-parse round trip as the load. Whole
            // seconds are kept for the verification dates and only the day for the email and
            // installation dates.
            if (flag2)
                sqlCommand.Parameters.AddWithValue("@verificationDate", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@verificationDate",
                    DateTime.ParseExact(quote.OrderVerificationFields.VerificationDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));

            if (flag3)
                sqlCommand.Parameters.AddWithValue("@verificationCompleteDate", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@verificationCompleteDate",
                    DateTime.ParseExact(quote.OrderVerificationFields.VerificationCompleteDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));

            if (flag4)
                sqlCommand.Parameters.AddWithValue("@verificationCompleteEmailDate", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@verificationCompleteEmailDate",
                    DateTime.ParseExact(quote.OrderVerificationFields.VerificationCompleteEmailDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture));

            // An IncidentID of 0, the value the load uses for NULL, is stored as NULL.
            if (quote.OrderVerificationFields.IncidentID == 0)
                sqlCommand.Parameters.AddWithValue("@incidentID", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@incidentID", quote.OrderVerificationFields.IncidentID);

            if (string.IsNullOrEmpty(quote.OrderVerificationFields.IncidentNumber))
                sqlCommand.Parameters.AddWithValue("@incidentNumber", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@incidentNumber", quote.OrderVerificationFields.IncidentNumber);

            // Empty or null text fields become NULL. Longer values are cut to a fixed length: 30
            // characters for the two status fields and duration, 50 for the crew.
            if (string.IsNullOrEmpty(quote.OrderVerificationFields.VerificationStatus))
                sqlCommand.Parameters.AddWithValue("@VerificationStatus", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@VerificationStatus", quote.OrderVerificationFields.VerificationStatus.Length <= 30 ? quote.OrderVerificationFields.VerificationStatus : quote.OrderVerificationFields.VerificationStatus.Substring(0, 30));

            if (flag5)
                sqlCommand.Parameters.AddWithValue("@installationStartDate", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@installationStartDate",
                    DateTime.ParseExact(quote.OrderVerificationFields.InstallationStartDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture));

            if (flag6)
                sqlCommand.Parameters.AddWithValue("@installationEndDate", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@installationEndDate",
                    DateTime.ParseExact(quote.OrderVerificationFields.InstallationEndDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), "yyyy-MM-dd", CultureInfo.InvariantCulture));

            if (string.IsNullOrEmpty(quote.OrderVerificationFields.InstallationStatus))
                sqlCommand.Parameters.AddWithValue("@installationStatus", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@installationStatus", quote.OrderVerificationFields.InstallationStatus.Length <= 30 ? quote.OrderVerificationFields.InstallationStatus : quote.OrderVerificationFields.InstallationStatus.Substring(0, 30));

            if (string.IsNullOrEmpty(quote.OrderVerificationFields.InstallCrew))
                sqlCommand.Parameters.AddWithValue("@installCrew", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@installCrew", quote.OrderVerificationFields.InstallCrew.Length <= 50 ? quote.OrderVerificationFields.InstallCrew : quote.OrderVerificationFields.InstallCrew.Substring(0, 50));

            if (string.IsNullOrEmpty(quote.OrderVerificationFields.InstallDuration))
                sqlCommand.Parameters.AddWithValue("@installDuration", DBNull.Value);
            else
                sqlCommand.Parameters.AddWithValue("@installDuration", quote.OrderVerificationFields.InstallDuration.Length <= 30 ? quote.OrderVerificationFields.InstallDuration : quote.OrderVerificationFields.InstallDuration.Substring(0, 30));

            sqlCommand.ExecuteNonQuery();
        }

        // The email is sent only after ExecuteNonQuery returns. If the save throws, no email goes
        // out, and the transaction's commit is still up to the caller.
        if (flag)
            SendCustomOrderVerificationEmail(quote);
    }

    /// <summary>
    /// Builds the subject and body, looks up a sender and a recipient, and sends only when both
    /// addresses are found. Otherwise it returns without doing anything.
    /// </summary>
    private void SendCustomOrderVerificationEmail(clsQuotation quote)
    {
        var subject = "Order Verification has been completed on quote " + quote.QuoteNumber;
        var body = quote.OrderVerificationFields.VerifierName + " has completed order verification on this quote." + Environment.NewLine + "Please review and make any necessary changes.  If you have any questions, please contact " + quote.OrderVerificationFields.VerifierName + ".";
        var email = string.Empty;
        var toAddress = string.Empty;
        var fullUserName = string.Empty;
        // A positive IncidentID together with a non-empty IncidentNumber switches the message to
        // the "updates completed" wording.
        var flag = quote.OrderVerificationFields.IncidentID > 0 && !string.IsNullOrEmpty(quote.OrderVerificationFields.IncidentNumber);

        // The current user's email is looked up only when gUserID is set. The "updates" text uses
        // that user's full name in place of VerifierName.
        if (gUserID != Guid.Empty)
        {
            var uid = gUserID;

            if (flag)
            {
                fullUserName = GetFullUserName(uid, false);
                subject = "Order Verification updates have been completed on quote " + quote.QuoteNumber;
                body = fullUserName + " has completed the order verification updates on this quote. This quote is ready to be booked. Please review. If you have any questions, please contact " + fullUserName + ".";
            }

            email = GetUserEmail(uid);
        }

        // The sales rep is resolved only when both a rep code and the current user's email exist.
        // Of the user IDs returned for that rep, only the first one's email is used.
        if (!string.IsNullOrEmpty(quote.SalesRepCode) && !string.IsNullOrEmpty(email))
        {
            var salesRepID = GetSalesRepID(quote.SalesRepCode);
            var list = new List<Guid> { salesRepID };
            var userIDsForSalesPeople = GetUserIDsForSalesPeople(list);
            if (userIDsForSalesPeople.Count > 0)
                toAddress = GetUserEmail(userIDsForSalesPeople[0]);
        }

        // The sales-rep address is passed first and the current user's address second.
        if (!string.IsNullOrEmpty(email) && !string.IsNullOrEmpty(toAddress))
            SendEmailMessage(toAddress, email, subject, body);
    }

    /// <summary>
    /// Inserts a new setup charge or updates an existing one, returns its ID, and may push the
    /// saved values to the sync API. The whole method, including the sync message, runs under
    /// m_oLockObject, so concurrent saves through this instance are serialized.
    /// </summary>
    public override int SaveCustomSetupCharge(CustomSetupCharge customSetupCharge)
    {
        bool bUpdate;
        int iID;
        lock (m_oLockObject)
        {
            bUpdate = false;

            iID = m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
            {
                // bUpdate is reset inside the delegate because ExecuteWithRetry may run it more
                // than once. Each attempt must decide insert or update afresh.
                bUpdate = false;

                using (var sqlCommand = new SqlCommand("SELECT CustomSetupCharges.* FROM CustomSetupCharges where ID = @ID", conn, trans))
                {
                    sqlCommand.CommandType = CommandType.Text;
                    sqlCommand.CommandTimeout = CommandTimeOut;
                    sqlCommand.Parameters.AddWithValue("@ID", customSetupCharge.ID);

                    // SqlCommandBuilder derives the INSERT and UPDATE commands from this SELECT.
                    // AddWithKey loads the table's primary key into the schema, which the builder
                    // needs to generate the UPDATE.
                    var sqlDataAdapter = new SqlDataAdapter(sqlCommand);
                    var sqlCommandBuilder = new SqlCommandBuilder(sqlDataAdapter);

                    sqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    var dataSet = new DataSet();

                    sqlDataAdapter.Fill(dataSet, "CustomSetupCharges");

                    DataRow dataRow;

                    // A matching row means update. With no match, a new row is created, and the ID
                    // passed in is not used because the database assigns one.
                    if (dataSet.Tables[0].Rows.Count > 0)
                    {
                        dataRow = dataSet.Tables[0].Rows[0];
                        bUpdate = true;
                    }
                    else
                    {
                        dataRow = dataSet.Tables[0].NewRow();
                        bUpdate = false;
                    }

                    // Name and Description are both trimmed, so they must be non-null. A
                    // Description that is blank after trimming is stored as NULL.
                    dataRow["Name"] = customSetupCharge.Name.Trim();

                    if (customSetupCharge.Description.Trim().Length > 0)
                        dataRow["Description"] = customSetupCharge.Description.Trim();
                    else
                        dataRow["Description"] = DBNull.Value;

                    dataRow["ListPrice"] = customSetupCharge.ListPrice;
                    dataRow["DealerPrice"] = customSetupCharge.DealerPrice;
                    dataRow["CustomSetupChargeType"] = (int)customSetupCharge.CustomSetupChargeType;
                    dataRow["Active"] = customSetupCharge.Active;
                    dataRow["Deleted"] = customSetupCharge.Deleted;
                    // The DealerTaxable enum is stored as its integer value.
                    dataRow["DealerTaxable"] = Convert.ToInt32(customSetupCharge.DealerTaxable);

                    if (!bUpdate)
                        dataSet.Tables[0].Rows.Add(dataRow);

                    sqlDataAdapter.Update(dataSet, "CustomSetupCharges");

                    // For an insert, the new ID is read back on the same connection and
                    // transaction right after Update, before any other command runs on them.
                    if (bUpdate)
                        iID = customSetupCharge.ID;
                    else
                        iID = GetIdentity(conn, trans);

                    UpdateUsersLastServerUpdate(conn, false, trans);

                    return iID;
                }
            });

            // Sync runs outside the retried database work, so a failure here comes after the
            // database work has completed. Runs only when the configuration enables syncing
            // discounts and charges.
            if (AppConfig is { DataSyncConfiguration.SyncDiscountsAndChargesDataToERP: true })
            {
                // The payload mirrors the stored row: blank Description becomes null, Active and
                // Deleted become bytes 0 or 1, and DealerTaxable becomes an int.
                var data = SerializeObject(new { ID = iID, Name = customSetupCharge.Name.Trim(), Description = customSetupCharge.Description.Trim().Length > 0 ? customSetupCharge.Description.Trim() : null, customSetupCharge.ListPrice, customSetupCharge.DealerPrice, CustomSetupChargeType = (int)customSetupCharge.CustomSetupChargeType, Active = Convert.ToByte(customSetupCharge.Active), Deleted = Convert.ToByte(customSetupCharge.Deleted), DealerTaxable = Convert.ToInt32(customSetupCharge.DealerTaxable) }, new JsonSerializerSettings { Formatting = Formatting.Indented });
                // The message key is the ID for an update and null for an insert.
                SendUpdateMessage(SeparationMode.ApiMessageKeyType.CustomSetupChargeID, bUpdate ? iID.ToString() : null, "fenmero/v1/customsetupcharge", data, "POST");
            }

            return iID;
        }
    }

    /// <summary>
    /// This overload includes inactive charges and applies no type filter.
    /// </summary>
    public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted)
    {
        return GetCustomSetupCharges(bIncludeDeleted, true, null);
    }

    /// <summary>
    /// Builds the WHERE clause piece by piece. flag tracks whether a WHERE has already been
    /// written, so later conditions start with AND instead. For example, bIncludeDeleted false,
    /// bIncludeInactive false and types with integer values 1 and 3 give "WHERE Deleted = 0 AND
    /// Active = 1 AND CustomSetupChargeType IN (1,3)".
    /// </summary>
    public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, List<CustomSetupChargeType> listCustomSetupChargeTypes)
    {
        return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
        {
            var flag = false;
            var customSetupChargeList = new CustomSetupChargeList();
            var commandText = "SELECT ID, Name, Description, ListPrice, DealerPrice, CustomSetupChargeType, Active, Deleted, DealerTaxable FROM CustomSetupCharges ";

            if (!bIncludeDeleted)
            {
                flag = true;
                commandText += " WHERE Deleted = 0";
            }

            if (!bIncludeInactive)
            {
                if (flag)
                    commandText += " AND Active = 1";
                else
                    commandText += " WHERE Active = 1";

                flag = true;
            }

            // A null list means no type filter. A non-null list is expected to hold at least one
            // type, because its values become the entire IN list.
            if (listCustomSetupChargeTypes != null)
            {
                if (flag)
                    commandText += " AND ";
                else
                    commandText += " WHERE ";

                flag = true;
                var text = string.Empty;

                // Each enum is written as its integer value, with a comma after every item except
                // the last. Only numbers enter the SQL text this way.
                for (var i = 0; i < listCustomSetupChargeTypes.Count; i++)
                    text = text + (int)listCustomSetupChargeTypes[i] + (i == listCustomSetupChargeTypes.Count - 1 ? "" : ",");

                commandText = commandText + "CustomSetupChargeType IN (" + text + ")";
            }

            using (var sqlCommand = new SqlCommand(commandText, conn, trans))
            {
                sqlCommand.CommandType = CommandType.Text;
                sqlCommand.CommandTimeout = CommandTimeOut;
                using var sqlDataReader = sqlCommand.ExecuteReader();

                // Columns are read by position in SELECT order. The type column is read with
                // GetByte, so it must be stored as a single byte. A NULL column leaves that
                // property at its CustomSetupCharge default.
                while (sqlDataReader.Read())
                {
                    var customSetupCharge = new CustomSetupCharge();
                    customSetupCharge.ID = sqlDataReader.GetInt32(0);

                    if (!sqlDataReader.IsDBNull(1))
                        customSetupCharge.Name = sqlDataReader.GetString(1);

                    if (!sqlDataReader.IsDBNull(2))
                        customSetupCharge.Description = sqlDataReader.GetString(2);

                    if (!sqlDataReader.IsDBNull(3))
                        customSetupCharge.ListPrice = Convert.ToDouble(sqlDataReader.GetValue(3));

                    if (!sqlDataReader.IsDBNull(4))
                        customSetupCharge.DealerPrice = Convert.ToDouble(sqlDataReader.GetValue(4));

                    if (!sqlDataReader.IsDBNull(5))
                        customSetupCharge.CustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), sqlDataReader.GetByte(5));

                    if (!sqlDataReader.IsDBNull(6))
                        customSetupCharge.Active = Convert.ToBoolean(sqlDataReader.GetValue(6));

                    if (!sqlDataReader.IsDBNull(7))
                        customSetupCharge.Deleted = Convert.ToBoolean(sqlDataReader.GetValue(7));

                    if (!sqlDataReader.IsDBNull(8))
                        customSetupCharge.DealerTaxable = (TaxCalculationTypes)Convert.ToInt32(sqlDataReader.GetValue(8));

                    customSetupChargeList.Add(customSetupCharge);
                }

                return customSetupChargeList;
            }
        });
    }

    /// <summary>
    /// Returns null when no row has this ID. The ID on the result is taken from the argument, not
    /// from column 0. This uses the retry overload that supplies only a connection, with no
    /// transaction.
    /// </summary>
    public override CustomSetupCharge GetCustomSetupCharge(int CustomSetupChargeID)
    {
        return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
        {
            CustomSetupCharge customSetupCharge = null;
            using (var sqlCommand = new SqlCommand("SELECT ID, Name, Description, ListPrice, DealerPrice, CustomSetupChargeType, Active, Deleted, DealerTaxable FROM CustomSetupCharges WHERE ID=@ID", conn))
            {
                sqlCommand.CommandType = CommandType.Text;
                sqlCommand.CommandTimeout = CommandTimeOut;
                sqlCommand.Parameters.AddWithValue("@ID", CustomSetupChargeID);
                using var sqlDataReader = sqlCommand.ExecuteReader();

                if (sqlDataReader.Read())
                {
                    customSetupCharge = new CustomSetupCharge();
                    customSetupCharge.ID = CustomSetupChargeID;

                    if (!sqlDataReader.IsDBNull(1))
                        customSetupCharge.Name = sqlDataReader.GetString(1);

                    if (!sqlDataReader.IsDBNull(2))
                        customSetupCharge.Description = sqlDataReader.GetString(2);

                    if (!sqlDataReader.IsDBNull(3))
                        customSetupCharge.ListPrice = Convert.ToDouble(sqlDataReader.GetValue(3));

                    if (!sqlDataReader.IsDBNull(4))
                        customSetupCharge.DealerPrice = Convert.ToDouble(sqlDataReader.GetValue(4));

                    if (!sqlDataReader.IsDBNull(5))
                        customSetupCharge.CustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), sqlDataReader.GetByte(5));

                    if (!sqlDataReader.IsDBNull(6))
                        customSetupCharge.Active = Convert.ToBoolean(sqlDataReader.GetValue(6));

                    if (!sqlDataReader.IsDBNull(7))
                        customSetupCharge.Deleted = Convert.ToBoolean(sqlDataReader.GetValue(7));

                    if (!sqlDataReader.IsDBNull(8))
                        customSetupCharge.DealerTaxable = (TaxCalculationTypes)Convert.ToInt32(sqlDataReader.GetValue(8));
                }

                return customSetupCharge;
            }
        });
    }

    public override DataSet GetClientShippingForUser(Guid UserID)
    {
        return GetClientShippingForUser(UserID, "Name");
    }

    public override DataSet GetClientShippingForUser(Guid UserID, string SortField)
    {
        return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
        {
            // SortField is put into the SQL text only if it consists entirely of letters, digits,
            // underscores, whitespace, commas, dots and square brackets. Otherwise "Name" is used.
            // "City, Name" passes, while "Name;" and a null or empty value fall back to "Name".
            var sortField = Regex.IsMatch(SortField ?? string.Empty, @"^[\w\s,.\[\]]+$") ? SortField : "Name";
            using var sqlCommand = new SqlCommand("SELECT ClientsShipAddresses.* FROM ClientsShipAddresses ORDER BY " + sortField, conn);
            sqlCommand.CommandType = CommandType.Text;
            sqlCommand.CommandTimeout = CommandTimeOut;
            // Fill opens and closes the connection itself if needed. It returns every
            // ClientsShipAddresses row in a table named "ClientsShipAddresses".
            var sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            var dataSet = new DataSet();
            sqlDataAdapter.Fill(dataSet, "ClientsShipAddresses");
            return dataSet;
        });
    }

    /// <summary>
    /// Finds the client's default ship address by joining on Clients.DefaultShipAddressID. The
    /// table is empty when the client does not exist or has no default address.
    /// </summary>
    public override DataSet GetClientShippingDefault(Guid ClientID)
    {
        return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn)
        {
            const string selectCmd = "SELECT ClientsShipAddresses.* FROM Clients INNER JOIN ClientsShipAddresses ON Clients.DefaultShipAddressID = ClientsShipAddresses.ID WHERE Clients.ClientID = @ClientID";
            using var sqlCommand = new SqlCommand(selectCmd, conn);
            // The parameter is declared as UniqueIdentifier explicitly, so the Guid is sent with
            // that SQL type rather than one inferred from the value.
            var value = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier)
            {
                Value = ClientID
            };
            sqlCommand.Parameters.Add(value);
            sqlCommand.CommandType = CommandType.Text;
            sqlCommand.CommandTimeout = CommandTimeOut;
            var sqlDataAdapter = new SqlDataAdapter(sqlCommand);
            var dataSet = new DataSet();
            sqlDataAdapter.Fill(dataSet, "ClientsShipAddresses");
            return dataSet;
        });
    }
}
