/*
 * Writes the side tables that belong to one quotation, each keyed by the quote's ID, and for every
 * section decides whether to save it or delete its stored rows. SaveQuoteRowSchemaVersionTwoTables
 * runs the sections in a fixed order and passes one connection and transaction to every helper, so
 * they all write inside the caller's transaction. Each section helper tests whether the quote
 * holds data for that section and then calls either a save overload with a different signature or
 * a matching delete. Payment and deposit share one routine whose string prefix forms both the
 * table name and the column names; it loads any existing row through a data adapter, changes or
 * adds it, and writes it back. Sold-to addresses are written only for the sections named in
 * AppConfig.EnableSoldToSearch, and HaveDescriptionColumn probes the schema for a LineItems
 * column.
 */
using System;
using System.Collections;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Data;
using System.Data.SqlClient;

using FENMERO.ParadigmSqlRetry.SqlServer;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Security.Cryptography;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using System.Net.Http;
using Newtonsoft.Json;
using ZALDETIA.StockUnitDataAccess;
using System.Windows.Forms;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
        /// <summary>
        /// This method is to check if Description column exists in LineItems table.
        /// </summary>
        /// <returns></returns>
        private bool HaveDescriptionColumn()
        {
            // The lambda captures rc, and rc only becomes true after the probe query runs without
            // throwing.
            bool rc = false;
            return m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                // "where 1=0" returns no rows, so the query only tests whether SQL Server can
                // compile it against the current LineItems schema; a missing column raises an
                // error on execution.
                using (var c = new SqlCommand("select description from lineitems where 1=0", conn))
                {
                    try
                    {
                        // The empty catch swallows every exception, not just an invalid column
                        // name, so any failure here is reported as false.
                        c.ExecuteNonQuery();
                        rc = true;
                    }
                    catch { }
                }

                // The lambda's result becomes the result of ExecuteWithRetry, which this method
                // returns.
                return rc;
            });

        }

        /// <summary>
        /// This method is to save quote row schema being used by version two tables
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        /// <param name="quoteLastModified"></param>
        /// <param name="trans"></param>
        private void SaveQuoteRowSchemaVersionTwoTables(clsQuotation oQuote, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            // Quote Additional fields
            SaveQuoteAdditionalFields(oQuote, pplusConn, trans);

            // Quote Certification
            SaveQuoteCertification(oQuote, pplusConn, trans);
            
            // Quote Contacts
            SaveQuoteContact(oQuote, pplusConn, quoteLastModified, trans);

            // Flag Message
            SaveQuoteFlagMessage(oQuote, pplusConn, trans);

            // Order Acknowledgment
            SaveQuoteOrderAck(oQuote, pplusConn, trans);

            // Shipping Address
            SaveQuoteShippingAddress(oQuote, pplusConn, trans);

            // Quote Billing Address
            SaveQuoteBillingAddress(oQuote, pplusConn, quoteLastModified, trans);

            // Quote Sold ToInfo
            SaveQuoteSoldToInfo(oQuote, pplusConn, trans);


            // Quote Payment & Deposit Information
            SaveQuotePaymentDepositInformation(oQuote, pplusConn, trans);

            // Quote Opportunity ID
            SaveQuoteOpportunity(oQuote, pplusConn, trans);

            // Quote Special Order Units
            SaveQuoteSpecialOrderUnit(oQuote, pplusConn, trans);

            // Customer Project Info
            SaveQuoteCustomerProjectInfo(oQuote, pplusConn, trans);

            // PK Attributes for Quote totalline
            SaveQuoteTotalLinePKAttributes(oQuote, pplusConn, trans);
        }

        /// <summary>
        /// =Save quote payment and deposit informaation based on oQuote
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuotePaymentDepositInformation(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A null PaymentInformation and one whose HaveData is false lead to the same place:
            // the stored row is deleted, so clearing the section in the quote removes it from the
            // database instead of leaving an old row behind.
            if (oQuote.PaymentInformation != null && oQuote.PaymentInformation.HaveData())
            {
                // If we have payment information then save it.

                SaveQuotePaymentDepositInformation(oQuote, oQuote.PaymentInformation, "Payment", pplusConn, trans);
            }
            else
            {
                // If we don't have payment information, then delete it.

                DeleteQuotePaymentDepositInformation(oQuote, "Payment", pplusConn, trans);
            }

            // Deposit is handled on its own, so a quote can end up with a saved payment row and a
            // deleted deposit row, or the reverse.
            if (oQuote.DepositInformation != null && oQuote.DepositInformation.HaveData())
            {
                // If we have deposit information then save it

                SaveQuotePaymentDepositInformation(oQuote, oQuote.DepositInformation, "Deposit", pplusConn, trans);
            }
            else
            {
                // If we don't have deposit information, then delete it.

                DeleteQuotePaymentDepositInformation(oQuote, "Deposit", pplusConn, trans);
            }
        }

        /// <summary>
        /// 	Delete quote payment or deposit information - @param p indicates if it is payment or deposit
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="p"></param>
        /// <param name="pplusConn"></param>
        private void DeleteQuotePaymentDepositInformation(clsQuotation oQuote, string p, SqlConnection pplusConn, SqlTransaction trans)
        {
            // p is joined into both the table and the key column names, and only the ID is a
            // parameter; for "Payment" the text becomes "delete FROM QuotePaymentInformation where
            // PaymentQuoteID = @QuoteID".
            var c = new SqlCommand("delete FROM Quote" + p + "Information where " + p + "QuoteID = @QuoteID", pplusConn,trans);
            var prm = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            prm.Value = oQuote.QuotationID;
            c.Parameters.Add(prm);

            // Every row for the quote is deleted; when none exist, zero rows are affected and no
            // error is raised.
            c.ExecuteNonQuery();
        }

        /// <summary>
        /// Save quote payment or deposit information - @param p indicates if it is payment or deposit
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oPI"></param>
        /// <param name="p"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuotePaymentDepositInformation(clsQuotation oQuote, PaymentInformation oPI, string p, SqlConnection pplusConn, SqlTransaction trans)
        {
            // This flag records whether the row was fetched from the database or created here,
            // which decides at the end whether it must be added to the table.
            bool updateRow = false;

            // Uses the same prefix scheme as the delete, for example "Deposit" reads
            // QuoteDepositInformation filtered on DepositQuoteID.
            var c = new SqlCommand("SELECT * FROM Quote" + p + "Information WHERE " + p + "QuoteID = @QuoteID", pplusConn, trans);
            var prm = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            prm.Value = oQuote.QuotationID;
            c.Parameters.Add(prm);

            c.CommandTimeout = CommandTimeOut;
            c.CommandType = CommandType.Text;
            var dataAdapter = new SqlDataAdapter(c);
            DataSet dataSet;
            dataSet = new DataSet();
            // The command builder derives the INSERT and UPDATE statements that dataAdapter.Update
            // needs from this SELECT, so the adapter can write the row back without any
            // hand-written SQL.
            SqlCommandBuilder cBuilder = new SqlCommandBuilder(dataAdapter);
            // AddWithKey also loads the table's primary key and column constraints into the
            // DataTable, so the new row is checked against them when it is added.
            dataAdapter.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey;
            // The DataSet is new, so the table filled here is Tables[0], which the code below
            // relies on.
            dataAdapter.Fill(dataSet, "Quote" + p + "Information");


            DataRow row;
            // If several rows share the quote ID, only the first is changed.
            if (dataSet.Tables[0].Rows.Count > 0)
            {
                updateRow = true;
                row = dataSet.Tables[0].Rows[0];
            }
            else
            {
                // A new row starts detached with only its key set here; it joins the table only
                // when it is added further down.
                row = dataSet.Tables[0].NewRow();
                row[p + "QuoteID"] = oQuote.QuotationID;
                updateRow = false;
            }

            // DateTime.MinValue stands for no date and is stored as NULL instead of year 1.
            if (oPI.PaymentDate != DateTime.MinValue)
            {
                row[p + "Date"] = oPI.PaymentDate;
            }
            else
            {
                row[p + "Date"] = DBNull.Value;
            }

            row[p + "Amount"] = oPI.Amount;
            row[p + "DiscountPercentage"] = oPI.DiscountPercentage;
            row[p + "CheckNumber"] = oPI.CheckNumber;
            // The card type enum is stored by its integer value.
            row[p + "CreditCardType"] = (int)oPI.CreditCardType;
            // An empty card number leaves the column as it was: an existing row keeps its stored
            // value, and a new row keeps the column's default. Otherwise the number is passed
            // through EnCrypt before storing.
            if (oPI.CreditCardNumber.Length > 0)
            {
                row[p + "CreditCardNumber"] = EnCrypt(oPI.CreditCardNumber);
            }
        
            // ExpirationDate is a string and is stored unchanged only if it parses as a date and
            // is not DateTime.MinValue in yyyy-MM-dd form, which is "0001-01-01". For example
            // "abc" and "0001-01-01" both become NULL. TryParse uses the current culture.
            if (DateTime.TryParse(oPI.ExpirationDate, out DateTime parsed) && oPI.ExpirationDate != DateTime.MinValue.ToString("yyyy-MM-dd"))
            {
                row[p + "ExpirationDate"] = oPI.ExpirationDate;
            }
            else
            {
                row[p + "ExpirationDate"] = DBNull.Value;
            }

            row[p + "TaxExemptNumber"] = oPI.TaxExemptNumber;
            row[p + "Notes"] = oPI.PaymentNotes;
            // The plain authorization and account columns are always cleared; these values are
            // written only to the Enc columns below.
            row[p + "AuthorizationNumber"] = DBNull.Value;
            row[p + "AccountNumber"] = DBNull.Value;

            // A PaymentMethod whose integer value is -1 means none; the Method column is then left
            // as it was, not set to NULL.
            if ((int)oPI.PaymentMethod != -1)
            {
                row[p + "Method"] = (int)oPI.PaymentMethod;
            }

            // Unlike the card number, a null or empty authorization number clears the stored value
            // to NULL.
            if (oPI.AuthorizationNumber != null && oPI.AuthorizationNumber.Length > 0)
            {
                row[p + "AuthorizationNumberEnc"] = EnCrypt(oPI.AuthorizationNumber);
            }
            else
            {
                row[p + "AuthorizationNumberEnc"] = DBNull.Value;
            }

            // Account number follows the same rule: it is stored through EnCrypt when present and
            // set to NULL otherwise.
            if (oPI.AccountNumber != null && oPI.AccountNumber.Length > 0)
            {
                row[p + "AccountNumberEnc"] = EnCrypt(oPI.AccountNumber);
            }
            else
            {
                row[p + "AccountNumberEnc"] = DBNull.Value;
            }

            row[p + "SubscriptionId"] = oPI.SubscriptionId;
            // Only a newly created row is added; a fetched row is already in the table and is
            // tracked as modified.
            if (!updateRow)
            {
                dataSet.Tables[0].Rows.Add(row);
            }

            // Update sends an INSERT for an added row or an UPDATE for a modified one, using the
            // commands the builder generated.
            dataAdapter.Update(dataSet, "Quote" + p + "Information");
        }

        /// <summary>
        /// 	Save quote Certificate data
        /// </summary>
        /// <param name="oQuote"></param>
        public override void SaveQuoteCertification(clsQuotation oQuote)
        {
            // Public entry point: m_oRetry passes in a connection and transaction, and the private
            // overload does the save or delete with them.
            m_oRetry.ExecuteWithRetry((conn,trans) =>
            {
                SaveQuoteCertification(oQuote, conn, trans);
            });
        }
        /// <summary>
        /// 	Save quote Certification data based on signings inside oQuote,
        /// 	       Update certification data, if empty  - delete certification.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuoteCertification(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // The literal "Empty" counts as no certificate, the same as null or an empty string,
            // and leads to a delete.
            if (oQuote.XMLCertificate != null && oQuote.XMLCertificate.Length > 0 && oQuote.XMLCertificate != "Empty")
            {
                // If we have certification information then save it.

                SaveQuoteCertification(oQuote.XMLCertificate, oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                // If we don't have certification information, then delete it.

                DeleteQuoteCertification(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Save quote contact data
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuoteContact(clsQuotation oQuote, SqlConnection pplusConn, DateTime quoteLastModified,SqlTransaction trans)
        {
            // Both clientinfo and ProjectOwner are needed to save; if either is null the
            // QuoteContact row is deleted, even when the other one holds data.
            if (oQuote.clientinfo != null && oQuote.ProjectOwner != null)
            {
                using(var c = CreateCommand(pplusConn, "dbo.SaveQuoteContact", CommandType.StoredProcedure, trans))
                {
                    c.Parameters.AddWithValue("@QuoteID", oQuote.QuotationID);
                    // Both objects are serialized and compressed with Zip.ZipData before they are
                    // passed to the stored procedure.
                    c.Parameters.AddWithValue("@ContactComp", Zip.ZipData(oQuote.clientinfo.GetSerialization()));
                    c.Parameters.AddWithValue("@ProjectOwnerComp", Zip.ZipData(oQuote.ProjectOwner.GetSerialization()));
                    // The caller's quoteLastModified timestamp goes to the procedure alongside the
                    // data.
                    c.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
                    c.ExecuteNonQuery();
                }
            }
            else
            {
                // Deletes the quote's contact rows by ID; no rows to delete is not an error.
                using (var c1 = CreateCommand(pplusConn, "delete FROM QuoteContact where QuoteID = @QuoteID", CommandType.Text, trans))
                {
                    var p1 = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    p1.Value = oQuote.QuotationID;
                    c1.Parameters.Add(p1);

                    c1.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Save Opportunity data.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuoteOpportunity(clsQuotation oQuote, SqlConnection pplusConn,SqlTransaction trans)
        {
            // An Opportunity ID of "-1" marks no opportunity and is treated the same as null, so
            // the stored opportunity is deleted.
            if ((oQuote.Opportunity != null) && (oQuote.Opportunity.ID != "-1"))
            {
                // Besides the serialized opportunity, its account status and ID are passed as
                // separate values.
                SaveQuoteOpportunity(oQuote.Opportunity.GetSerialization(), oQuote.QuotationID,
                    pplusConn, oQuote.Opportunity.AccountStatus, oQuote.Opportunity.ID, trans);
            }
            else
            {
                DeleteQuoteOpportunity(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Deletes quote opportunity
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        private void DeleteQuoteOpportunity(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Removes every opportunity row stored for the quote.
            var c = new SqlCommand("delete FROM QuoteOpportunities where QuoteID = @QuoteID",
                                   pplusConn, trans);

            var p = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            p.Value = quoteID;
            c.Parameters.Add(p);
            c.ExecuteNonQuery();
        }
        /// <summary>
        /// Stores Flag Messages
        /// </summary>
        /// <param name="oQuote"></param>
        private void SaveQuoteFlagMessage(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A message that is only whitespace counts as empty, and the saved text is trimmed, so
            // "  Hold  " is stored as "Hold".
            if (oQuote.QuoteFlagMessage != null && oQuote.QuoteFlagMessage.Trim().Length > 0)
            {
                SaveQuoteFlagMessage(oQuote.QuoteFlagMessage.Trim(),
                                             oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                DeleteQuoteFlagMessage(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Saves additional fields
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        private void SaveQuoteAdditionalFields(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // A null or zero-length AdditionalFields value deletes the quote's stored additional
            // fields.
            if (oQuote.AdditionalFields != null && oQuote.AdditionalFields.Length > 0)
            {
                // If we have data about additional fields then save it.

                SaveQuoteAdditionalFields(oQuote.AdditionalFields,
                                                  oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                // If we don't have data in the additional fields table for the given QuoteId, then delete it.

                DeleteQuoteAdditionalFields(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Saves the order acknowledgement XML or deletes it, treating null, an empty string and
        /// the literal "Empty" as no data, the same rule the certification uses.
        /// </summary>
        private void SaveQuoteOrderAck(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oQuote.XMLAcknowledgement != null &&
                oQuote.XMLAcknowledgement.Length > 0 &&
                oQuote.XMLAcknowledgement != "Empty")
            {
                // If we have Acknowledgment information then save it.

                SaveQuoteOrderAck(oQuote.XMLAcknowledgement,
                                          oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                // If we don't have Acknowledgment information, then delete it.

                DeleteQuoteOrderAck(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Saves customer project info, or deletes it when the quote has no client info
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteCustomerProjectInfo(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Only clientinfo is checked here; unlike the contact save, a missing ProjectOwner
            // does not cause a delete.
            if (oQuote.clientinfo != null)
            {
                SaveQuoteCustomerProjectInfo(oQuote, oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                DeleteQuoteCustomerProjectInfo(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Replaces the total line PK attributes of a PK test
        /// </summary>
        /// <param name="pkTest"></param>
        /// <param name="conn"></param>
        /// <param name="trans"></param>
        private void SavePKTestTotalLinePKAttributes(PKTest pkTest, SqlConnection conn, SqlTransaction trans)
        {
            // Existing attributes are always deleted first, so an empty list leaves the PK test
            // with none, and the insert below never meets old rows.
            DeletePKTestTotalLinePKAttributes(pkTest.PKTestID, conn, trans);

            // LinePKAttributes is read directly, so it must not be null for Count to be checked.
            ArrayList attributes = pkTest.LinePKAttributes;
            if (attributes.Count > 0)
            {
                SavePKTestTotalLinePKAttributes(pkTest, pkTest.PKTestID, conn, trans);
            }
        }

        /// <summary>
        /// Replaces the total line PK attributes of a quote
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteTotalLinePKAttributes(clsQuotation quote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Same delete-then-insert order as for PK tests: whatever is stored is removed first,
            // and an empty list leaves the quote with no attributes.
            DeleteQuoteTotalLinePKAttributes(quote.QuotationID, pplusConn, trans);

            ArrayList attributes = quote.LinePKAttributes;
            if (attributes.Count > 0)
            {
                // Rows are written again only when the quote has at least one attribute.
                SaveQuoteTotalLinePKAttributes(quote, quote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Saves the shipping address, or deletes it when there is nothing to store
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteShippingAddress(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // quoteShippingInfo is used without a null check. A save happens if it has any
            // shipping fields or if the project owner has a shipping name, and both are passed on
            // so the save can draw on either.
            if (oQuote.quoteShippingInfo.HasShippingFields() ||
                (oQuote.ProjectOwner != null && oQuote.ProjectOwner.HaveShippingName))
            {
                SaveQuoteShippingAddress(oQuote.quoteShippingInfo, oQuote.ProjectOwner,
                                         oQuote.QuotationID, pplusConn, trans);
            }
            else
            {
                // Neither source has shipping data, so any stored shipping address for the quote
                // is removed.
                DeleteQuoteQuoteShippingAddress(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Saves the billing address, or deletes it when there is no billing information
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="centerPointConn"></param>
        /// <param name="quoteLastModified"></param>
        /// <param name="trans"></param>
        private void SaveQuoteBillingAddress(clsQuotation quote, SqlConnection centerPointConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            // QuoteBillingInfo is read without a null check. When HasBillingInfo is false, the
            // delete procedure runs instead.
            if (quote.QuoteBillingInfo.HasBillingInfo)
            {
                AddressInfo address = quote.QuoteBillingInfo;

                using (var c = CreateCommand(centerPointConn, "SaveQuoteBillingAddress", CommandType.StoredProcedure, trans))
                {
                    // This local function captures the command; a null or empty value adds no
                    // parameter at all instead of an empty string, so the stored procedure's
                    // handling of an omitted parameter applies.
                    void AddIfNotEmpty(string name, string value)
                    {
                        if (!string.IsNullOrEmpty(value))
                        {
                            c.Parameters.AddWithValue(name, value);
                        }
                    }

                    // The ID and the last-modified timestamp are always sent, whichever address
                    // fields are empty.
                    c.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                    c.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
                    AddIfNotEmpty("@Name", address.Name);
                    AddIfNotEmpty("@Address1", address.Address1);
                    AddIfNotEmpty("@Address2", address.Address2);
                    AddIfNotEmpty("@Address3", address.Address3);
                    AddIfNotEmpty("@City", address.City);
                    AddIfNotEmpty("@County", address.County);
                    AddIfNotEmpty("@State", address.State);
                    AddIfNotEmpty("@Country", address.Country);
                    AddIfNotEmpty("@PostalCode", address.PostalCode);
                    AddIfNotEmpty("@Phone", address.Phone);
                    AddIfNotEmpty("@MobilePhone", address.MobilePhone);
                    AddIfNotEmpty("@Email", address.Email);
                    AddIfNotEmpty("@Fax", address.Fax);
                    AddIfNotEmpty("@CustomField1", quote.QuoteBillingInfo.CustomField1);
                    AddIfNotEmpty("@CustomField2", quote.QuoteBillingInfo.CustomField2);
                    AddIfNotEmpty("@CustomField3", quote.QuoteBillingInfo.CustomField3);
                    // AddressOverride is not filtered like the text fields; it is sent on every
                    // save.
                    c.Parameters.AddWithValue("@AddressOverride", quote.QuoteBillingInfo.AddressOverride);
                    AddIfNotEmpty("@Instructions", quote.QuoteBillingInfo.Instructions);
                    AddIfNotEmpty("@IntegrationID", quote.QuoteBillingInfo.IntegrationID);
                    c.ExecuteNonQuery();
                }
            }
            else
            {
                // The delete procedure receives only the quote ID.
                using (var c = CreateCommand(centerPointConn, "DeleteQuoteBillingAddress", CommandType.StoredProcedure, trans))
                {
                    c.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                    c.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Saves the sold to shipping, billing and job info addresses enabled for sold to search
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="centerPointConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteSoldToInfo(clsQuotation quote, SqlConnection centerPointConn, SqlTransaction trans)
        {
            // Without AppConfig, nothing is saved or deleted for any sold-to section.
            if (AppConfig == null)
            {
                return;
            }

            // One command is reused for up to three procedure calls, with its parameters cleared
            // before each later section.
            using (var c = new SqlCommand())
            {
                void AddIfNotEmpty(string name, string value)
                {
                    if (!string.IsNullOrEmpty(value))
                    {
                        c.Parameters.AddWithValue(name, value);
                    }
                }

                // The save-or-delete choice is made from the parameter count before @QuoteID is
                // added; adding the ID first would make the count never zero. For example, if all
                // nine shipping fields are empty the count is 0, so
                // DeleteQuoteSoldToShippingAddress runs with only @QuoteID.
                void SaveOrDelete(string saveProcedure, string deleteProcedure)
                {
                    // Without any address data the stored address is deleted.
                    c.CommandText = c.Parameters.Count != 0 ? saveProcedure : deleteProcedure;
                    c.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                    c.ExecuteNonQuery();
                }

                c.Connection = centerPointConn;
                c.Transaction = trans;
                c.CommandType = CommandType.StoredProcedure;
                c.CommandTimeout = CommandTimeOut;
                c.Parameters.Clear();

                // Each section runs only when its name is found in EnableSoldToSearch; a section
                // that is not listed is neither saved nor deleted.
                if (AppConfig.EnableSoldToSearch.Contains("Shipping"))
                {
                    // With a null clientinfo every ?. yields null, so no fields are added and the
                    // section's delete procedure runs.
                    AddIfNotEmpty("@Name", quote.clientinfo?.ShipName);
                    AddIfNotEmpty("@Address1", quote.clientinfo?.ShipAddr1);
                    AddIfNotEmpty("@Address2", quote.clientinfo?.ShipAddr2);
                    AddIfNotEmpty("@City", quote.clientinfo?.ShipCity);
                    AddIfNotEmpty("@State", quote.clientinfo?.ShipState);
                    AddIfNotEmpty("@PostalCode", quote.clientinfo?.ShipZip);
                    AddIfNotEmpty("@Phone", quote.clientinfo?.ShipPhone);
                    AddIfNotEmpty("@MobilePhone", quote.clientinfo?.ShipMobilePhone);
                    AddIfNotEmpty("@Email", quote.clientinfo?.ShipEmail);
                    SaveOrDelete("SaveQuoteSoldToShippingAddress", "DeleteQuoteSoldToShippingAddress");
                }

                if (AppConfig.EnableSoldToSearch.Contains("Billing"))
                {
                    // Clearing drops the previous section's fields and its @QuoteID, so the count
                    // check in SaveOrDelete sees only this section's fields.
                    c.Parameters.Clear();
                    AddIfNotEmpty("@Name", quote.clientinfo?.BillName);
                    AddIfNotEmpty("@Address1", quote.clientinfo?.BillAddr1);
                    AddIfNotEmpty("@Address2", quote.clientinfo?.BillAddr2);
                    AddIfNotEmpty("@City", quote.clientinfo?.BillCity);
                    AddIfNotEmpty("@State", quote.clientinfo?.BillState);
                    AddIfNotEmpty("@PostalCode", quote.clientinfo?.BillZip);
                    AddIfNotEmpty("@Phone", quote.clientinfo?.BillPhone);
                    AddIfNotEmpty("@MobilePhone", quote.clientinfo?.BillMobilePhone);
                    AddIfNotEmpty("@Email", quote.clientinfo?.BillEmail);
                    SaveOrDelete("SaveQuoteSoldToBillingAddress", "DeleteQuoteSoldToBillingAddress");
                }

                if (AppConfig.EnableSoldToSearch.Contains("Job Info"))
                {
                    // As with billing, clearing here keeps the job info save-or-delete choice
                    // independent of the earlier sections.
                    c.Parameters.Clear();
                    AddIfNotEmpty("@Name", quote.clientinfo?.JobName);
                    AddIfNotEmpty("@Address1", quote.clientinfo?.JobAddress);
                    AddIfNotEmpty("@Address2", quote.clientinfo?.JobAddress2);
                    AddIfNotEmpty("@City", quote.clientinfo?.JobCity);
                    AddIfNotEmpty("@State", quote.clientinfo?.JobState);
                    AddIfNotEmpty("@PostalCode", quote.clientinfo?.JobZip);
                    AddIfNotEmpty("@Phone", quote.clientinfo?.JobPhone);
                    AddIfNotEmpty("@MobilePhone", quote.clientinfo?.JobMobilePhone);
                    AddIfNotEmpty("@Email", quote.clientinfo?.JobEmail);
                    SaveOrDelete("SaveQuoteSoldToJobInfoAddress", "DeleteQuoteSoldToJobInfoAddress");
                }
            }
        }

        /// <summary>
        /// Saves quote notes
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="quoteNotes"></param>
        public override void SaveQuoteNotes(Guid quoteID, string quoteNotes)
        {
            // Delegates to m_oResourceSchedulingDataAccess; no connection or transaction from this
            // class is involved.
            m_oResourceSchedulingDataAccess.SaveQuoteNotes(quoteID, quoteNotes);
        }

        /// <summary>
        /// Saves special order unit data, or deletes it when the quote has none
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void SaveQuoteSpecialOrderUnit(clsQuotation oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {
            // HasSpecialOrderData decides between save and delete; note that the save overload
            // takes the connection before the quote ID.
            if (oQuote.HasSpecialOrderData())
            {
                SaveQuoteSpecialOrderUnit(oQuote, pplusConn, oQuote.QuotationID, trans);
            }
            else
            {
                DeleteQuoteSpecialOrderUnit(oQuote.QuotationID, pplusConn, trans);
            }
        }

        /// <summary>
        /// Deletes quote additional fields
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void DeleteQuoteAdditionalFields(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Removes every additional fields row for the quote, leaving nothing stored for it.
            var c = new SqlCommand("delete FROM QuoteAdditionalFields where QuoteID = @QuoteID",
                                   pplusConn, trans);

            var p = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            p.Value = quoteID;
            c.Parameters.Add(p);
            c.ExecuteNonQuery();
        }
        /// <summary>
        /// Deletes quote certifications
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="pplusConn"></param>
        /// <param name="trans"></param>
        private void DeleteQuoteCertification(Guid quoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Removes the quote's certification rows; deleting when none exist affects no rows and
            // raises no error.
            var c = new SqlCommand("delete FROM QuoteCertification where QuoteID = @QuoteID",
                                   pplusConn, trans);
            var p = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
            p.Value = quoteID;
            c.Parameters.Add(p);
            c.ExecuteNonQuery();
        }
    }
}
