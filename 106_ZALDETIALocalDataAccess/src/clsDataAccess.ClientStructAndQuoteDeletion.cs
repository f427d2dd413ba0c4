/*
 * Reads client records from a data reader into a client structure, checks whether a quote is
 * marked for deletion, deletes quotes from the local database, and removes the files on disk that
 * belong to quotes, projects and line-item drawings. DeleteQuote is the main path. Under the
 * shared lock it reads the quote's project, deletes the quote's rows from several tables, and
 * removes the project when no quote still references it and caching is off. It then deletes the
 * quote's files and, with caching on, its cache entry. File paths are built by joining msSavePath
 * or a given base directory with IDs and suffixes. The drawing deletion methods walk a line-item
 * tree recursively and share one helper for the per-item file names.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.IO;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using Ionic.Zip;


namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Class clsDataAccess.
    /// </summary>
    /// <seealso cref="ZALDETIA.IDataAccess.IDataAccess" />
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        /// <summary>
        /// Copies the columns of every row the reader returns onto oCD, which is passed by ref so
        /// the assignments reach the caller's variable. A DBNull column leaves its field untouched.
        /// So with several rows the last non-null value of each column wins, and with no rows oCD
        /// comes back exactly as it was passed in. Every column named below has to exist in the
        /// reader's result set, and the direct casts need the column types to match exactly.
        /// </summary>
        private void FillClientStructFromRow(System.Data.Common.DbDataReader oReader, ref ZALDETIA.CommonLibrary.ClientsStruct oCD)
        {
            // One decryptor is created per call and reused for every encrypted column of every
            // row.
            ZALDETIA.CommonLibrary.Security.Encryption Decryptor = new ZALDETIA.CommonLibrary.Security.Encryption("<encryption-key>");
            while (oReader.Read())
            {
                // ClientID is only taken while oCD still holds Guid.Empty. The first row with a
                // non-null ClientID fixes it, and later rows cannot change it. A caller that
                // passes a struct with an ID already set keeps that ID.
                if (oCD.ClientID == Guid.Empty)
                {
                    if (oReader["ClientID"] != DBNull.Value)
                    {
                        oCD.ClientID = (Guid)oReader["ClientID"];
                    }
                }
                if (oReader["LastServerUpdate"] != DBNull.Value)
                {
                    oCD.LastServerUpdate = (DateTime)oReader["LastServerUpdate"];
                }
                // For each address and contact field, the encrypted column (named with an E
                // prefix) wins, and the plain column is read only when the encrypted one is null.
                // Example: if EShipName and ShipName are both set, the decrypted EShipName is
                // used. If EShipName is null and ShipName is "X", ShipName becomes "X". If both
                // are null, the field keeps its old value.
                if (oReader["EShipName"] != DBNull.Value)
                {
                    oCD.ShipName = Decryptor.DecryptFromString((string)oReader["EShipName"]);
                }
                else if (oReader["ShipName"] != DBNull.Value)
                {
                    oCD.ShipName = (string)oReader["ShipName"];
                }
                if (oReader["EShipAddr1"] != DBNull.Value)
                {
                    oCD.ShipAddr1 = Decryptor.DecryptFromString((string)oReader["EShipAddr1"]);
                }
                else if (oReader["ShipAddr1"] != DBNull.Value)
                {
                    oCD.ShipAddr1 = (string)oReader["ShipAddr1"];
                }
                if (oReader["EShipAddr2"] != DBNull.Value)
                {
                    oCD.ShipAddr2 = Decryptor.DecryptFromString((string)oReader["EShipAddr2"]);
                }
                else if (oReader["ShipAddr2"] != DBNull.Value)
                {
                    oCD.ShipAddr2 = (string)oReader["ShipAddr2"];
                }
                if (oReader["EShipCity"] != DBNull.Value)
                {
                    oCD.ShipCity = Decryptor.DecryptFromString((string)oReader["EShipCity"]);
                }
                else if (oReader["ShipCity"] != DBNull.Value)
                {
                    oCD.ShipCity = (string)oReader["ShipCity"];
                }
                if (oReader["EShipState"] != DBNull.Value)
                {
                    oCD.ShipState = Decryptor.DecryptFromString((string)oReader["EShipState"]);
                }
                else if (oReader["ShipState"] != DBNull.Value)
                {
                    oCD.ShipState = (string)oReader["ShipState"];
                }
                // Same encrypted-first rule as above, written with a nested if instead of else if.
                if (oReader["EShipZip"] != DBNull.Value)
                {
                    oCD.ShipZip = Decryptor.DecryptFromString((string)oReader["EShipZip"]);
                }
                else
                {
                    if (oReader["ShipZip"] != DBNull.Value)
                    {
                        oCD.ShipZip = (string)oReader["ShipZip"];
                    }
                }
                if (oReader["EShipPhone"] != DBNull.Value)
                {
                    oCD.ShipPhone = Decryptor.DecryptFromString((string)oReader["EShipPhone"]);
                }
                else
                {
                    if (oReader["ShipPhone"] != DBNull.Value)
                    {
                        oCD.ShipPhone = (string)oReader["ShipPhone"];
                    }
                }
                if (oReader["EShipFax"] != DBNull.Value)
                {
                    oCD.ShipFax = Decryptor.DecryptFromString((string)oReader["EShipFax"]);
                }
                else
                {
                    if (oReader["ShipFax"] != DBNull.Value)
                    {
                        oCD.ShipFax = (string)oReader["ShipFax"];
                    }
                }
                // The flag is stored as an integer and unboxed as int, so the column must come
                // back as a 32-bit integer. Convert.ToBoolean maps 0 to false and any other value,
                // for example 1 or -1, to true.
                if (oReader["CreditHold"] != DBNull.Value)
                {
                    oCD.CreditHold = Convert.ToBoolean((int)oReader["CreditHold"]);
                }
                // The value is unboxed as double and then narrowed to float, so the column must be
                // a double in the result set. Precision beyond about seven significant digits is
                // lost in the narrowing.
                if (oReader["ShipDiscount"] != DBNull.Value)
                {
                    oCD.ShipDiscount = (float)(double)oReader["ShipDiscount"];
                }
                if (oReader["ShipPaymentTerm"] != DBNull.Value)
                {
                    oCD.ShipPaymentTerm = (string)oReader["ShipPaymentTerm"];
                }
                // Convert.ToString accepts whatever type the column holds, unlike the direct
                // string casts used for most columns here.
                if (oReader["IntegrationID"] != DBNull.Value)
                {
                    oCD.IntegrationID = Convert.ToString(oReader["IntegrationID"]);
                }
                if (oReader["EBillName"] != DBNull.Value)
                {
                    oCD.BillName = Decryptor.DecryptFromString((string)oReader["EBillName"]);
                }
                else if (oReader["BillName"] != DBNull.Value)
                {
                    oCD.BillName = (string)oReader["BillName"];
                }
                if (oReader["EBillAddr1"] != DBNull.Value)
                {
                    oCD.BillAddr1 = Decryptor.DecryptFromString((string)oReader["EBillAddr1"]);
                }
                else if (oReader["BillAddr1"] != DBNull.Value)
                {
                    oCD.BillAddr1 = (string)oReader["BillAddr1"];
                }
                if (oReader["EBillAddr2"] != DBNull.Value)
                {
                    oCD.BillAddr2 = Decryptor.DecryptFromString((string)oReader["EBillAddr2"]);
                }
                else if (oReader["BillAddr2"] != DBNull.Value)
                {
                    oCD.BillAddr2 = (string)oReader["BillAddr2"];
                }
                if (oReader["EBillCity"] != DBNull.Value)
                {
                    oCD.BillCity = Decryptor.DecryptFromString((string)oReader["EBillCity"]);
                }
                else if (oReader["BillCity"] != DBNull.Value)
                {
                    oCD.BillCity = (string)oReader["BillCity"];
                }
                if (oReader["EBillState"] != DBNull.Value)
                {
                    oCD.BillState = Decryptor.DecryptFromString((string)oReader["EBillState"]);
                }
                else if (oReader["BillState"] != DBNull.Value)
                {
                    oCD.BillState = (string)oReader["BillState"];
                }
                if (oReader["EBillZip"] != DBNull.Value)
                {
                    oCD.BillZip = Decryptor.DecryptFromString((string)oReader["EBillZip"]);
                }
                else if (oReader["BillZip"] != DBNull.Value)
                {
                    oCD.BillZip = (string)oReader["BillZip"];
                }
                if (oReader["EBillPhone"] != DBNull.Value)
                {
                    oCD.BillPhone = Decryptor.DecryptFromString((string)oReader["EBillPhone"]);
                }
                else if (oReader["BillPhone"] != DBNull.Value)
                {
                    oCD.BillPhone = (string)oReader["BillPhone"];
                }
                if (oReader["EBillFax"] != DBNull.Value)
                {
                    oCD.BillFax = Decryptor.DecryptFromString((string)oReader["EBillFax"]);
                }
                else if (oReader["BillFax"] != DBNull.Value)
                {
                    oCD.BillFax = (string)oReader["BillFax"];
                }
                if (oReader["EBillAddr1"] != DBNull.Value)
                {
                    oCD.BillAddr1 = Decryptor.DecryptFromString((string)oReader["EBillAddr1"]);
                }
                else if (oReader["BillAddr1"] != DBNull.Value)
                {
                    oCD.BillAddr1 = (string)oReader["BillAddr1"];
                }
                if (oReader["EBillCustomerInfo"] != DBNull.Value)
                {
                    oCD.BillCustomerInfo = Decryptor.DecryptFromString((string)oReader["EBillCustomerInfo"]);
                }
                else if (oReader["BillCustomerInfo"] != DBNull.Value)
                {
                    oCD.BillCustomerInfo = (string)oReader["BillCustomerInfo"];
                }
                if (oReader["EShipCustomerInfo"] != DBNull.Value)
                {
                    oCD.ShipCustomerInfo = Decryptor.DecryptFromString((string)oReader["EShipCustomerInfo"]);
                }
                else if (oReader["ShipCustomerInfo"] != DBNull.Value)
                {
                    oCD.ShipCustomerInfo = (string)oReader["ShipCustomerInfo"];
                }
                // Same integer-to-boolean rule as CreditHold: 0 gives false, any other value gives
                // true.
                if (oReader["BillingAsShip"] != DBNull.Value)
                {
                    oCD.BillingSameAsShipping = Convert.ToBoolean((int)oReader["BillingAsShip"]);
                }
                // HavePreferences uses the same integer-to-boolean conversion.
                if (oReader["HavePreferences"] != DBNull.Value)
                {
                    oCD.HavePreferences = Convert.ToBoolean((int)oReader["HavePreferences"]);
                }
                if (oReader["Disclaimer"] != DBNull.Value)
                {
                    oCD.DisclaimerPreference = (string)oReader["Disclaimer"];
                }
                if (oReader["Lot"] != DBNull.Value)
                {
                    oCD.Lot = (string)oReader["Lot"];
                }
                // Country and county fields, for both ship and bill, follow the encrypted-first
                // rule as well.
                if (oReader["EShipCountry"] != DBNull.Value)
                {
                    oCD.ShipCountry = Decryptor.DecryptFromString((string)oReader["EShipCountry"]);
                }
                else if (oReader["ShipCountry"] != DBNull.Value)
                {
                    oCD.ShipCountry = (string)oReader["ShipCountry"];
                }
                if (oReader["EBillCountry"] != DBNull.Value)
                {
                    oCD.BillCountry = Decryptor.DecryptFromString((string)oReader["EBillCountry"]);
                }
                else if (oReader["BillCountry"] != DBNull.Value)
                {
                    oCD.BillCountry = (string)oReader["BillCountry"];
                }
                if (oReader["EShipCounty"] != DBNull.Value)
                {
                    oCD.ShipCounty = Decryptor.DecryptFromString((string)oReader["EShipCounty"]);
                }
                else if (oReader["ShipCounty"] != DBNull.Value)
                {
                    oCD.ShipCounty = (string)oReader["ShipCounty"];
                }
                if (oReader["EBillCounty"] != DBNull.Value)
                {
                    oCD.BillCounty = Decryptor.DecryptFromString((string)oReader["EBillCounty"]);
                }
                else if (oReader["BillCounty"] != DBNull.Value)
                {
                    oCD.BillCounty = (string)oReader["BillCounty"];
                }
                // Convert.ToInt32 accepts any numeric or numeric-string value that fits in an int.
                // A value outside the int range throws OverflowException instead of being
                // truncated.
                if (oReader["CustAccountID"] != DBNull.Value)
                {
                    oCD.CustAccountID = Convert.ToInt32(oReader["CustAccountID"]);
                }
                // The compressed blob is unzipped and passed to LoadSerialization on the existing
                // ShipBrandDiscounts object. The object is filled, not replaced, so
                // ShipBrandDiscounts must already be non-null on oCD when this column has data.
                if (oReader["ShipBrandDiscountsComp"] != DBNull.Value)
                {
                    oCD.ShipBrandDiscounts.LoadSerialization(Zip.UnZipData((byte[])oReader["ShipBrandDiscountsComp"]));
                }
                if (oReader["clientdisclaimerID"] != DBNull.Value)
                {
                    oCD.ClientDisclaimerID = Convert.ToInt32(oReader["clientdisclaimerID"]);
                }
                if (oReader["ShipPhoneCountry"] != DBNull.Value)
                {
                    oCD.ShipPhoneCountryCode = Convert.ToString(oReader["ShipPhoneCountry"]);
                }
                // Area code and number become integers while country code and extension stay
                // strings, so any leading zeros in the numeric parts cannot be kept.
                if (oReader["ShipPhoneAreaCode"] != DBNull.Value)
                {
                    oCD.ShipPhoneAreaCode = Convert.ToInt32(oReader["ShipPhoneAreaCode"]);
                }
                if (oReader["ShipPhoneNumber"] != DBNull.Value)
                {
                    oCD.ShipPhoneNumber = Convert.ToInt32(oReader["ShipPhoneNumber"]);
                }
                if (oReader["ShipPhoneExtension"] != DBNull.Value)
                {
                    oCD.ShipPhoneExtension = Convert.ToString(oReader["ShipPhoneExtension"]);
                }

                // The fax parts are split the same way as the phone parts: string country code and
                // extension, integer area code and number.
                if (oReader["ShipFaxCountry"] != DBNull.Value)
                {
                    oCD.ShipFaxCountryCode = Convert.ToString(oReader["ShipFaxCountry"]);
                }
                if (oReader["ShipFaxAreaCode"] != DBNull.Value)
                {
                    oCD.ShipFaxAreaCode = Convert.ToInt32(oReader["ShipFaxAreaCode"]);
                }
                if (oReader["ShipFaxNumber"] != DBNull.Value)
                {
                    oCD.ShipFaxNumber = Convert.ToInt32(oReader["ShipFaxNumber"]);
                }
                if (oReader["ShipFaxExtension"] != DBNull.Value)
                {
                    oCD.ShipFaxExtension = Convert.ToString(oReader["ShipFaxExtension"]);
                }


                // Billing phone and fax follow the shipping layout.
                if (oReader["BillPhoneCountry"] != DBNull.Value)
                {
                    oCD.BillPhoneCountryCode = Convert.ToString(oReader["BillPhoneCountry"]);
                }
                if (oReader["BillPhoneAreaCode"] != DBNull.Value)
                {
                    oCD.BillPhoneAreaCode = Convert.ToInt32(oReader["BillPhoneAreaCode"]);
                }
                if (oReader["BillPhoneNumber"] != DBNull.Value)
                {
                    oCD.BillPhoneNumber = Convert.ToInt32(oReader["BillPhoneNumber"]);
                }
                // ToString is used rather than a cast, so this column may hold any type.
                if (oReader["BillMobilePhone"] != DBNull.Value)
                {
                    oCD.BillMobilePhone = oReader["BillMobilePhone"].ToString();
                }
                if (oReader["BillPhoneExtension"] != DBNull.Value)
                {
                    oCD.BillPhoneExtension = Convert.ToString(oReader["BillPhoneExtension"]);
                }

                if (oReader["BillFaxCountry"] != DBNull.Value)
                {
                    oCD.BillFaxCountryCode = Convert.ToString(oReader["BillFaxCountry"]);
                }
                if (oReader["BillFaxAreaCode"] != DBNull.Value)
                {
                    oCD.BillFaxAreaCode = Convert.ToInt32(oReader["BillFaxAreaCode"]);
                }
                if (oReader["BillFaxNumber"] != DBNull.Value)
                {
                    oCD.BillFaxNumber = Convert.ToInt32(oReader["BillFaxNumber"]);
                }
                if (oReader["BillFaxExtension"] != DBNull.Value)
                {
                    oCD.BillFaxExtension = Convert.ToString(oReader["BillFaxExtension"]);
                }


                // The Ship name and email columns, and all Gen and Job columns below, have no
                // encrypted counterpart and are cast straight to string, so each must be a text
                // column.
                if (oReader["ShipFirstName"] != DBNull.Value)
                {
                    oCD.ShipFirstName = (string)oReader["ShipFirstName"];
                }
                if (oReader["ShipLastName"] != DBNull.Value)
                {
                    oCD.ShipLastName = (string)oReader["ShipLastName"];
                }
                if (oReader["ShipEmail"] != DBNull.Value)
                {
                    oCD.ShipEmail = (string)oReader["ShipEmail"];
                }
                // ShipMobilePhone, like BillMobilePhone, goes through ToString and does not depend
                // on the column type.
                if (oReader["ShipMobilePhone"] != DBNull.Value)
                {
                    oCD.ShipMobilePhone = oReader["ShipMobilePhone"].ToString();
                }
                if (oReader["BillEmail"] != DBNull.Value)
                {
                    oCD.BillEmail = (string)oReader["BillEmail"];
                }
                if (oReader["GenName"] != DBNull.Value)
                {
                    oCD.GenName = (string)oReader["GenName"];
                }
                if (oReader["GenAddress"] != DBNull.Value)
                {
                    oCD.GenAddress = (string)oReader["GenAddress"];
                }
                if (oReader["GenCity"] != DBNull.Value)
                {
                    oCD.GenCity = (string)oReader["GenCity"];
                }
                if (oReader["GenState"] != DBNull.Value)
                {
                    oCD.GenState = (string)oReader["GenState"];
                }
                if (oReader["GenZip"] != DBNull.Value)
                {
                    oCD.GenZip = (string)oReader["GenZip"];
                }
                if (oReader["GenPhone"] != DBNull.Value)
                {
                    oCD.GenPhone = (string)oReader["GenPhone"];
                }
                if (oReader["GenCellPhone"] != DBNull.Value)
                {
                    oCD.GenCellPhone = (string)oReader["GenCellPhone"];
                }
                if (oReader["GenBusinessPhone"] != DBNull.Value)
                {
                    oCD.GenBusinessPhone = (string)oReader["GenBusinessPhone"];
                }
                if (oReader["GenFax"] != DBNull.Value)
                {
                    oCD.GenFax = (string)oReader["GenFax"];
                }
                if (oReader["GenEmail"] != DBNull.Value)
                {
                    oCD.GenEmail = (string)oReader["GenEmail"];
                }
                if (oReader["GenName2"] != DBNull.Value)
                {
                    oCD.GenName2 = (string)oReader["GenName2"];
                }
                if (oReader["GenAddress2"] != DBNull.Value)
                {
                    oCD.GenAddress2 = (string)oReader["GenAddress2"];
                }
                if (oReader["GenCity2"] != DBNull.Value)
                {
                    oCD.GenCity2 = (string)oReader["GenCity2"];
                }
                if (oReader["GenState2"] != DBNull.Value)
                {
                    oCD.GenState2 = (string)oReader["GenState2"];
                }
                if (oReader["GenZip2"] != DBNull.Value)
                {
                    oCD.GenZip2 = (string)oReader["GenZip2"];
                }
                if (oReader["GenPhone2"] != DBNull.Value)
                {
                    oCD.GenPhone2 = (string)oReader["GenPhone2"];
                }
                if (oReader["GenCellPhone2"] != DBNull.Value)
                {
                    oCD.GenCellPhone2 = (string)oReader["GenCellPhone2"];
                }
                if (oReader["GenBusinessPhone2"] != DBNull.Value)
                {
                    oCD.GenBusinessPhone2 = (string)oReader["GenBusinessPhone2"];
                }
                if (oReader["GenFax2"] != DBNull.Value)
                {
                    oCD.GenFax2 = (string)oReader["GenFax2"];
                }
                if (oReader["GenEmail2"] != DBNull.Value)
                {
                    oCD.GenEmail2 = (string)oReader["GenEmail2"];
                }

                if (oReader["GenSalesPerson"] != DBNull.Value)
                {
                    oCD.GenSalesPerson = (string)oReader["GenSalesPerson"];
                }
                if (oReader["GenShippingZone"] != DBNull.Value)
                {
                    oCD.GenShippingZone = (string)oReader["GenShippingZone"];
                }
                if (oReader["GenDirections"] != DBNull.Value)
                {
                    oCD.GenDirections = (string)oReader["GenDirections"];
                }
                if (oReader["GenLeadSource"] != DBNull.Value)
                {
                    oCD.GenLeadSource = (string)oReader["GenLeadSource"];
                }

                if (oReader["JobName"] != DBNull.Value)
                {
                    oCD.JobName = (string)oReader["JobName"];
                }
                if (oReader["JobAddress"] != DBNull.Value)
                {
                    oCD.JobAddress = (string)oReader["JobAddress"];
                }
                if (oReader["JobAddress2"] != DBNull.Value)
                {
                    oCD.JobAddress2 = (string)oReader["JobAddress2"];
                }
                if (oReader["JobCity"] != DBNull.Value)
                {
                    oCD.JobCity = (string)oReader["JobCity"];
                }
                if (oReader["JobState"] != DBNull.Value)
                {
                    oCD.JobState = (string)oReader["JobState"];
                }
                if (oReader["JobZip"] != DBNull.Value)
                {
                    oCD.JobZip = (string)oReader["JobZip"];
                }
                if (oReader["JobCounty"] != DBNull.Value)
                {
                    oCD.JobCounty = (string)oReader["JobCounty"];
                }
                if (oReader["JobCountry"] != DBNull.Value)
                {
                    oCD.JobCountry = (string)oReader["JobCountry"];
                }
                if (oReader["JobPhone"] != DBNull.Value)
                {
                    oCD.JobPhone = (string)oReader["JobPhone"];
                }

                // ExtraDataField6 is read with a direct string cast, like the Gen and Job fields.
                if (oReader["ExtraDataField6"] != DBNull.Value)
                {
                    oCD.ExtraDataField6 = (string)oReader["ExtraDataField6"];
                }

                // Convert.ToString lets the Oracle numbers come back as either numeric or text
                // columns.
                if (oReader["OracleCustomerNumber"] != DBNull.Value)
                {
                    oCD.OracleCustomerNumber = Convert.ToString(oReader["OracleCustomerNumber"]);
                }
                if (oReader["OracleAccountNumber"] != DBNull.Value)
                {
                    oCD.OracleAccountNumber = Convert.ToString(oReader["OracleAccountNumber"]);
                }

            }
        }

        /// <summary>
        /// Is the quote marked for deletion.
        /// </summary>
        /// <param name="QuoteID">System.Guid.</param>
        /// <returns>System.Boolean.</returns>
        public bool IsQuoteMarkedForDeletion(System.Guid QuoteID)
        {
            // Returns true only when a Quotes row exists for QuoteID with MarkedForDeletion equal
            // to 1. An unknown QuoteID and an unmarked quote both give false.
            bool retVal;
            string sSQL;
            DbConnection conn = GetDBConnection();
            // GetGuidSyntax formats the Guid literal according to m_eCenterpointDBType, so the
            // same query text fits the configured database type.
            sSQL = "SELECT count(Q.QuoteID) FROM Quotes Q WHERE MarkedForDeletion = 1 and Q.QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
            using (DbDataReader reader = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteReader())
            {
                // No row, a null count or a zero count all fall through to false. Example: one
                // marked row gives a count of 1, so the result is true.
                if (reader.Read() && reader[0] != DBNull.Value && reader.GetInt32(0) > 0)
                {
                    retVal = true;
                }
                else
                {
                    retVal = false;
                }
            }

            // The connection is closed only after the reader has been disposed by the using block.
            CloseDBConnection(conn);
            return retVal;
        }

        /// <summary>
        /// Deletes the quote.
        /// </summary>
        /// <param name="QuoteID">System.Guid.</param>
        /// <returns>System.Boolean.</returns>
        public bool DeleteQuote(System.Guid QuoteID)
        {
            // Locking m_oLockObject stops two DeleteQuote calls from interleaving their reads and
            // deletes, so the project count below reflects a finished deletion.
            lock (m_oLockObject)
            {
                string sSQL;
                DbConnection conn;
                // -1 means no project. It stays -1 when the quote row is missing or its ProjectID
                // is null, and that skips the project cleanup further down.
                int lProjectID = -1;

                conn = GetDBConnection();

                // The project ID has to be read before the quote row is deleted, because
                // afterwards there is no row left to read it from.
                sSQL = "SELECT Q.ProjectID FROM Quotes Q WHERE Q.QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                using (DbDataReader reader = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteReader())
                {
                    if (reader.Read() && reader[0] != DBNull.Value)
                    {
                        lProjectID = reader.GetInt32(0);
                    }
                }

                // Each table is cleared with its own statement on the same connection. A QuoteID
                // with no matching rows simply affects zero rows, so deleting an unknown quote
                // runs without error.
                sSQL = "delete from Quotes where QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteNonQuery();

                sSQL = "delete from QuotePreferences where QuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteNonQuery();

                // Links are removed in both directions, so no quotestoquotes row is left naming
                // this quote as either child or parent.
                sSQL = "delete from quotestoquotes where ChildQuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteNonQuery();

                sSQL = "delete from quotestoquotes where ParentQuoteID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteNonQuery();

                // Removes the quote from users' recent-quote lists, which are keyed by QuotationID
                // rather than QuoteID.
                sSQL = "delete from userrecentquotes where QuotationID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);
                DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteNonQuery();

                // Project cleanup runs only when caching is disabled and a project ID was actually
                // found.
                if (!m_oCacheOptions.Enabled && lProjectID > -1)
                {
                    // Can we delete this project?
                    bool bDeleteProject = false;
                    // This count runs after the quote row is gone, so zero means the deleted quote
                    // was the last one in its project. Example: for a project with quotes A and B,
                    // deleting A leaves a count of 1 and keeps the project. Deleting B afterwards
                    // gives 0 and removes it.
                    sSQL = "SELECT COUNT(Q.QuoteID) AS QuotesWithProject FROM Quotes Q WHERE Q.ProjectID = " + lProjectID.ToString();
                    using (DbDataReader reader = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, conn).ExecuteReader())
                    {
                        if (reader.Read() && reader[0] != DBNull.Value && reader.GetInt32(0) == 0)
                        {
                            bDeleteProject = true;
                        }
                    }

                    if (bDeleteProject)
                    {
                        // The project's database record is removed through the still-open
                        // connection before its file on disk is deleted.
                        DeleteProject(lProjectID, conn);
                        DeleteProjectFile(lProjectID);
                    }
                }

                // Quote files are removed whether or not caching is enabled. The file name is the
                // quote's Guid in its default string form.
                DeleteQuoteFiles(QuoteID.ToString());
                {
                    // With caching enabled, the cached copy is dropped as well; the project check
                    // above is skipped in that mode.
                    if (m_oCacheOptions.Enabled)
                    {
                        DeleteQuoteFromCache(QuoteID);
                    }
                }

                CloseDBConnection(conn);
                // Returns true once every step has run, including when no quote with this ID
                // existed. Failures surface as exceptions rather than as a false result.
                return true;
            }
        }

        /// <summary>
        /// Deletes the project file.
        /// </summary>
        /// <param name="projectID">The project identifier.</param>
        private void DeleteProjectFile(int projectID)
        {
            // The project file is named by the ID alone, under a Projects folder in msSavePath.
            // Example: project 42 maps to msSavePath + "Projects\42", the same path
            // SaveProjectFile writes.
            string savePath = msSavePath + "Projects\\";

            // A missing file is ignored, so calling this for a project that was never saved does
            // nothing.
            if (File.Exists(savePath + projectID.ToString()))
                File.Delete(savePath + projectID.ToString());
        }

        /// <summary>
        /// Saves the project file.
        /// </summary>
        /// <param name="project">The project.</param>
        private void SaveProjectFile(ProjectData project)
        {
            // Uses the same Projects folder and ID-based name as DeleteProjectFile, so the two
            // stay paired.
            string savePath = msSavePath + "Projects\\";

            // The folder is created on demand, so the first project saved has somewhere to be
            // written.
            if (Directory.Exists(savePath) == false)
                Directory.CreateDirectory(savePath);

            // The project's serialized form is zipped with cPassword before writing, so the file
            // holds the compressed bytes, not the raw serialization.
            byte[] serialized = Zip.ZipData(project.GetSerialization(), cPassword);
            SaveFile(savePath + project.ProjectID.ToString(), serialized);
        }

        /// <summary>
        /// Deletes the quote files.
        /// </summary>
        /// <param name="sQuoteFileName">Name of the s quote file.</param>
        private void DeleteQuoteFiles(string sQuoteFileName)
        {
            // A quote name is tied to three things: the quote file, a search file with sSearchExt
            // appended, and a folder with a -D suffix. Example: name N gives msSavePath+N,
            // msSavePath+N+sSearchExt and the folder msSavePath+N-D\.
            string sSearchName = sQuoteFileName + sSearchExt;
            string sLinesDir = sQuoteFileName + "-D\\";

            // The sBakExt backup is checked for only inside this branch, that is, when the main
            // quote file exists.
            if (File.Exists(msSavePath + sQuoteFileName))
            {
                // delete old backup file, if it exists
                if (File.Exists(msSavePath + sQuoteFileName + sBakExt))
                    File.Delete(msSavePath + sQuoteFileName + sBakExt);

                File.Delete(msSavePath + sQuoteFileName);
            }

            // The search file and its backup are handled the same way as the quote file.
            if (File.Exists(msSavePath + sSearchName))
            {
                // delete old backup file, if it exists
                if (File.Exists(msSavePath + sSearchName + sBakExt))
                    File.Delete(msSavePath + sSearchName + sBakExt);

                File.Delete(msSavePath + sSearchName);
            }

            if (Directory.Exists(msSavePath + sLinesDir))
            {
                // Each file in the lines subfolder has a file of the same name in
                // sUnitConfigDirectory, and that file is deleted here. This has to happen before
                // the recursive delete below, because the names come from the lines folder.
                if (Directory.Exists(msSavePath + sLinesDir + sLines))
                {
                    foreach (string file in Directory.GetFiles(msSavePath + sLinesDir + sLines))
                    {
                        FileInfo fi = new FileInfo(file);
                        // Only the file name is kept from the lines entry. The match is made by
                        // name alone in the unit configuration folder.
                        if (File.Exists(msSavePath + sUnitConfigDirectory + "\\" + fi.Name))
                            File.Delete(msSavePath + sUnitConfigDirectory + "\\" + fi.Name);
                    }
                }

                // Removes the -D folder recursively, including the lines subfolder and anything
                // else inside it.
                Directory.Delete(msSavePath + sLinesDir, true);
            }
        }

        /// <summary>
        /// Deletes the drawing files.
        /// </summary>
        /// <param name="oMaster">The o master.</param>
        private void DeleteDrawingFiles(clsLineItemMaster oMaster, string BaseDirectory)
        {
            // Delete the drawing for the item itself
            DeleteDrawingFilesShared(oMaster.LineItemMasterID, oMaster.AdditionalDrawings, BaseDirectory);

            // Delete all child Items
            foreach (clsLineItem item in oMaster.LineItems)
            {
                // Descends into each child through the clsLineItem overload, so the whole tree
                // under the master is visited depth first. The master's own files are removed
                // before any child's.
                DeleteDrawingFiles(item, BaseDirectory);
            }
        }

        /// <summary>
        /// Deletes the drawing files.
        /// </summary>
        /// <param name="oLine">The o line.</param>
        private void DeleteDrawingFiles(clsLineItem oLine, string BaseDirectory)
        {
            // Delete the drawing for the item itself
            DeleteDrawingFilesShared(oLine.LineItemID, oLine.AdditionalDrawings, BaseDirectory);

            // Delete all child Items
            foreach (clsLineItem item in oLine.LineItems)
            {
                // Recursion stops at lines whose LineItems collection is empty. Each level handles
                // its own ID before its children.
                DeleteDrawingFiles(item, BaseDirectory);
            }
        }

        /// <summary>
        /// Deletes the drawing files shared.
        /// </summary>
        /// <param name="ID">The identifier.</param>
        /// <param name="AdditionalDrawings">The additional drawings.</param>
        private void DeleteDrawingFilesShared(Guid ID, LineItemDrawingList AdditionalDrawings, string BaseDirectory)
        {
            // Names are formed by appending the Guid to BaseDirectory, so BaseDirectory must
            // already end with a separator. For ID g, the targets are BaseDirectory+g,
            // BaseDirectory+g-R and BaseDirectory+g-section for each additional drawing.
            string filename = BaseDirectory + ID.ToString();
            DeleteFile(filename);

            // Normal Raster
            DeleteFile(filename + "-R");

            // Additional drawings
            if (AdditionalDrawings != null)
                foreach (LineItemDrawing drawing in AdditionalDrawings)
                {
                    // A null AdditionalDrawings skips this loop. Otherwise the ToString form of
                    // each DrawingSection becomes the file suffix.
                    DeleteFile(filename + "-" + drawing.DrawingSection.ToString());
                }
        }

        /// <summary>
        /// Deletes the file.
        /// </summary>
        /// <param name="sFileName">Name of the s file.</param>
        private void DeleteFile(string sFileName)
        {
            // Wraps the path in a FileInfo and hands it to the FileInfo overload of DeleteFile.
            DeleteFile(new FileInfo(sFileName));
        }
    }
}
