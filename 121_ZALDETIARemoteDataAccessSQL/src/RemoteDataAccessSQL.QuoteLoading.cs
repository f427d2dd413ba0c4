/*
 * Reads quote data, and data tied to quotes, from SQL Server through stored procedures and inline
 * queries, and writes quote history. Most public entry points run their work inside
 * m_oRetry.ExecuteWithRetry, which hands the delegate a SqlConnection, or a connection plus a
 * transaction. The private loaders take that connection as a parameter, so one full quote load
 * runs all its queries on a single connection. Loading a quote first resolves its row schema
 * version, then fills the core rows and then the attached collections in a fixed order. History
 * reads and writes go to _historyService. A few calls also hold m_oLockObject while they run.
 */
#region Using

using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Data.SqlTypes;
using System.Runtime.Caching;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Runs the IsQuoteVerificationRequiredForClient procedure while holding m_oLockObject, so
        /// it never runs at the same time as other code that locks the same object. Only the first
        /// row is read. A missing row or a NULL flag yields false. The flag is converted through
        /// Int32, so a bit column becomes 1 or 0, and any nonzero integer (for example 2) counts as
        /// true.
        /// </summary>
        public override Boolean IsQuoteVerificationRequiredForClient(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    var returnValue = false;

                    using (SqlCommand cmd = new SqlCommand("IsQuoteVerificationRequiredForClient", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier);
                        cmd.Parameters[0].Value = ClientID;

                        cmd.CommandTimeout = CommandTimeOut;
                        using (var reader = cmd.ExecuteReader())
                        {
                            if (reader.Read() && reader["RequireQuoteVerification"] != DBNull.Value)
                            {
                                returnValue = Convert.ToBoolean(Convert.ToInt32(reader["RequireQuoteVerification"]));
                            }
                        }
                    }

                    return returnValue;
                });
            }
        }

        public override bool LinesNeedEngineering(Guid QuoteID, Guid LineItemMasterID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry((conn) =>
                {
                    var returnValue = false;

                    using (SqlCommand cmd = new SqlCommand("LinesNeedEngineering", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        cmd.Parameters[0].Value = QuoteID;

                        cmd.Parameters.Add("@LineItemMasterID", SqlDbType.UniqueIdentifier);
                        cmd.Parameters[1].Value = LineItemMasterID;

                        cmd.CommandTimeout = CommandTimeOut;
                        using (var reader = cmd.ExecuteReader())
                        {
                            if (reader.Read() && reader["LinesNeedEngineering"] != DBNull.Value)
                            {
                                returnValue = Convert.ToBoolean(Convert.ToInt32(reader["LinesNeedEngineering"]));
                            }
                        }
                    }

                    return returnValue;
                });
            }
        }
        /// <summary>
        /// Unlike the two checks above, this query takes no lock. If the client has no row, or
        /// MarkupType is NULL, the result stays MarkupTypes.MarkupPercent. Otherwise the stored
        /// integer is cast to the enum without range checking, so an unknown number passes through
        /// as an undefined enum value.
        /// </summary>
        public override MarkupTypes GetClientMarkupType(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                var returnValue = MarkupTypes.MarkupPercent;

                using (SqlCommand cmd = new SqlCommand("SELECT MarkupType FROM Clients WHERE ClientID = @ClientID", conn))
                {
                    cmd.Parameters.AddWithValue("@ClientID", ClientID);

                    using (var reader = cmd.ExecuteReader())
                    {
                        // GetInt32 on a NULL column throws, so the IsDBNull check must come first.
                        if (reader.Read() && !reader.IsDBNull(0))
                        {
                            returnValue = (MarkupTypes)reader.GetInt32(0);
                        }
                    }
                }

                return returnValue;
            });
        }

        /// <summary>
        /// Looks up the quote's schema version in its own call, then does a full load that also
        /// passes HashList to the attachment loader.
        /// </summary>
        public clsQuotation LoadQuoteAndSetAttachmentHashCodeList(Guid quoteId, AttachmentHashCodeList HashList)
        {
            var Version = GetQuoteSchemaVersion(quoteId);
            return LoadQuote(quoteId, Version, HashList);
        }
       
        /// <summary>
        /// Public overload with no attachment hash list. LoadQuoteAttachments receives null.
        /// </summary>
        public override clsQuotation LoadQuote(Guid quoteId, QuoteRowSchemaVersions Version)
        {
            return LoadQuote(quoteId, Version, null);
        }

        /// <summary>
        /// Every attempt of the retry delegate builds a new clsQuotation, so fields filled during a
        /// failed attempt never carry into the next one. The version-specific loader decides
        /// whether the quote exists. Only when it returns true are the secondary collections loaded
        /// and the quote returned. Otherwise the result is null. A version with no case throws
        /// before anything is read.
        /// </summary>
        private clsQuotation LoadQuote(Guid quoteId, QuoteRowSchemaVersions Version, AttachmentHashCodeList attachmentHashCodeList)
        {
            return m_oRetry.ExecuteWithRetry((oPPlusConn) =>
            {
                bool returnvalue;
                var quote = new clsQuotation();
                quote.QuotationID = quoteId;

                switch (Version)
                {
                    case QuoteRowSchemaVersions.VersionOne:
                        returnvalue = LoadQuoteSchemaVersionOne(quote, oPPlusConn);
                        break;

                    case QuoteRowSchemaVersions.VersionTwo:
                        returnvalue = LoadQuoteSchemaVersionTwo(quote, oPPlusConn);
                        break;
                    default:
                        throw new Exception("Unhandled quote schema version: " + Version.ToString());
                }

                // These loaders all share oPPlusConn and run one after another. Payment and
                // deposit details come from one helper, selected by the "Payment" or "Deposit"
                // string. The TouchQuote check below depends on the schema loader having set
                // TouchQuote earlier in this delegate.
                if (returnvalue)
                {
                    quote.PaymentInformation = LoadQuotePaymentDepositInformation(quote.QuotationID, "Payment", oPPlusConn);
                    quote.DepositInformation = LoadQuotePaymentDepositInformation(quote.QuotationID, "Deposit", oPPlusConn);
                    LoadQuoteProductGroupDates(quote, oPPlusConn);
                    LoadQuoteSpecialOrderAttachment(quote, oPPlusConn);
                    LoadDealerVendorQuotes(quote, oPPlusConn);
                    LoadQuoteAttachments(quote, oPPlusConn,attachmentHashCodeList);
                    LoadQuoteWebView(quote, oPPlusConn);
                    LoadProjectData(quote, oPPlusConn, false);
                    quote.QuoteWFInfo = GetQuoteWFInfo(quote.QuotationID, oPPlusConn);
                    quote.QuotePayments = LoadQuotePayments(quote.QuotationID, oPPlusConn);
                    quote.InsuranceCharges = GetInsuranceChargesForQuote(quote.QuotationID, oPPlusConn); 
                    quote.QuoteDiscounts = LoadQuoteDiscounts(quote.QuotationID, oPPlusConn);

                    if (quote.TouchQuote != null)
                    {
                        // Line groups are loaded only for ProjectManager and LimitedProjectManager
                        // touch quotes. Product categories are loaded for every quote that has a
                        // TouchQuote.
                        if (quote.TouchQuote.QuoteType == TabletQuoteType.ProjectManager || quote.TouchQuote.QuoteType == TabletQuoteType.LimitedProjectManager)
                        {
                            quote.TouchQuote.LineGroups = LoadTouchQuoteLineGroups(quote.QuotationID, oPPlusConn);
                        }

                        quote.TouchQuote.ProductCategories = LoadTouchQuoteProductCategories(quote.QuotationID, oPPlusConn);
                    }

                    LoadCustomVerificationFields(quote, oPPlusConn);
                    // Test codes are fetched on the same connection and handed to the quote
                    // through SetTestCodes, not assigned to a property.
                    quote.SetTestCodes(this.GetTestCodesForQuote(quote.QuotationID, oPPlusConn));
                }

                if (returnvalue)
                {
                    return quote;
                }
                else
                {
                    return null;
                }
            });
        }
        
        /// <summary>
        /// Calls GetInsuranceChargesForQuote and lets InsuranceCharge.LoadData map each row. The
        /// result is an empty list, never null, when the quote has no charges.
        /// </summary>
        private InsuranceChargeList GetInsuranceChargesForQuote(Guid QuoteID, SqlConnection oConnection)
        {
            var returnvalue = new InsuranceChargeList();
            using (var command = new SqlCommand("GetInsuranceChargesForQuote", oConnection))
            {
                command.CommandType = CommandType.StoredProcedure;
                command.CommandTimeout = CommandTimeOut;

                command.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        InsuranceCharge oCharge = new InsuranceCharge();
                        oCharge.LoadData(reader);
                        returnvalue.Add(oCharge);
                    }
                }
            }

            return returnvalue;
        }

        #region Helpers

        /// <summary>
        /// Maps an ArchiveLogViewSource to a connection string. Archive uses the archive connection
        /// string. Production, Warehouse and Tablet ask the archive configuration for that database
        /// type. Calculator, Meeting and StockUnit all share the application's main SQL Server
        /// connection string. Any other value returns string.Empty.
        /// </summary>
        private string GetSqlConnection(ArchiveLogViewSource source)
        {
            string ret = string.Empty;
            switch (source)
            {
                case ArchiveLogViewSource.Archive:
                    ret = this.m_oArchiveConfiguration.ArchiveConnectionString;
                    break;
                case ArchiveLogViewSource.Production:
                    ret = this.m_oArchiveConfiguration.ArchiveDatabaseConnectionString(ArchiveDatabaseType.ProductionDatabase);
                    break;
                case ArchiveLogViewSource.Warehouse:
                    ret = this.m_oArchiveConfiguration.ArchiveDatabaseConnectionString(ArchiveDatabaseType.Warehouse);
                    break;
                case ArchiveLogViewSource.Tablet:
                    ret = this.m_oArchiveConfiguration.ArchiveDatabaseConnectionString(ArchiveDatabaseType.Tablet);
                    break;
                case ArchiveLogViewSource.Calculator:
                    ret = base.AppConfig.SQLServerConnectionString;
                    break;
                case ArchiveLogViewSource.Meeting:
                    ret = base.AppConfig.SQLServerConnectionString;
                    break;
                case ArchiveLogViewSource.StockUnit:
                    ret = base.AppConfig.SQLServerConnectionString;
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Builds a command with the shared CommandTimeOut. A null or empty command leaves
        /// CommandText at its default. A transaction is attached only when one is passed, so the
        /// command runs outside any transaction unless the caller supplies one.
        /// </summary>
        private SqlCommand CreateCommand(SqlConnection conn, string command, CommandType cmdType,
            SqlTransaction trans = null)
        {
            SqlCommand ret = new SqlCommand();
            ret.CommandTimeout = CommandTimeOut;
            if (!String.IsNullOrEmpty(command))
            {
                ret.CommandText = command;
            }
            ret.CommandType = cmdType;
            ret.Connection = conn;
            if (trans != null)
            {
                ret.Transaction = trans;
            }
            return ret;
        }

        #endregion

        
        /// <summary>
        /// Looks up the schema version first with a separate call, then does the full load through
        /// the versioned overload, without attachment hashes.
        /// </summary>
        public override clsQuotation LoadQuote(Guid quoteId)
        {
            var Version = GetQuoteSchemaVersion(quoteId);
            return LoadQuote(quoteId, Version);
        }

        public override clsQuotation LoadQuoteWithoutLineInformation(Guid quoteId)
        {
            return LoadQuote(quoteId);
        }

        public override int GetQuoteDirtyBit(Guid QuoteID)
        {
            var value = 0;
            return value;
        }

        /// <summary>
        /// Appends one web-view photo per WebViewPhotos row to quote.ViewPhotos, which must already
        /// exist. Columns are read by position, in the order of the SELECT list. Columns 0 through
        /// 8 are read with typed getters and no NULL check, so a NULL in any of them throws. Only
        /// the three thumbnail columns map NULL to null.
        /// </summary>
        private void LoadQuoteWebView(clsQuotation quote, SqlConnection pplusConn)
        {
            using (SqlCommand command = new SqlCommand("SELECT PhotoID, Name, Width, Height, Container, Path, PhotoType, StorageAccount, CreationDate, ThumbnailContainer, ThumbnailPath, ThumbnailStorageAccount from WebViewPhotos where QuoteID = @QuoteID", pplusConn))
            {
                command.CommandType = CommandType.Text;
                command.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var photo = new ZALDETIA.CommonLibrary.FENMEROWebViewPhoto();
                        photo.PhotoID = reader.GetInt32(0);
                        photo.Name = reader.GetString(1);
                        photo.Width = reader.GetInt32(2);
                        photo.Height = reader.GetInt32(3);
                        photo.Container = reader.GetString(4);
                        photo.Path = reader.GetString(5);
                        // The stored integer is cast straight to WcpViewPhotoType without
                        // validation.
                        photo.PhotoType = (CommonLibrary.WcpViewPhotoType)reader.GetInt32(6);
                        photo.StorageAccount = reader.GetString(7);
                        photo.CreatedDate = reader.GetDateTime(8);
                        photo.ThumbnailContainer = reader.IsDBNull(9) ? null : reader.GetString(9);
                        photo.ThumbnailPath = reader.IsDBNull(10) ? null : reader.GetString(10);
                        photo.ThumbnailStorageAccount = reader.IsDBNull(11) ? null : reader.GetString(11);
                        quote.ViewPhotos.Add(photo);
                    }
                }
            }
        }

        /// <summary>
        /// Builds a SetupCharge for each row of the LoadSetupCharges procedure. Columns read
        /// without a DBNull check must be non-null, or the conversion throws. Custom and
        /// FreightTaxable are unboxed as (int), so those columns must arrive as int exactly.
        /// LaborTaxable and OverrideDealerPrice go through Convert.ToBoolean and accept any
        /// convertible type. Taxes become double, most amounts single, and SurtaxAmount decimal.
        /// </summary>
        private SetupChargeList LoadSetupCharges(Guid QuoteID, SqlConnection pplusConn)
        {
            SetupChargeList colSetupCharges = new SetupChargeList();
            using (SqlCommand cmd = new SqlCommand("LoadSetupCharges", pplusConn))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        SetupCharge oSetupCharge = new SetupCharge();

                        oSetupCharge.DealerPrice = Convert.ToSingle(reader["DealerPrice"]);

                        // Optional columns are assigned only when non-NULL, so the SetupCharge
                        // keeps its own default for them.
                        if (reader["Description"] != DBNull.Value)
                            oSetupCharge.Description = (string)reader["Description"];

                        oSetupCharge.ListPrice = Convert.ToSingle(reader["ListPrice"]);
                        oSetupCharge.Name = (string)reader["Name"];
                        oSetupCharge.SetupChargeID = (Guid)reader["SetupChargeID"];
                        oSetupCharge.Custom = Convert.ToBoolean((int)reader["Custom"]);
                        oSetupCharge.CustomerPrice = Convert.ToSingle(reader["CustomerPrice"]);
                        oSetupCharge.FreightCharge = Convert.ToSingle(reader["FreightCharge"]);
                        oSetupCharge.FreightPct = Convert.ToSingle(reader["FreightPct"]);
                        oSetupCharge.FreightTaxable = Convert.ToBoolean((int)reader["FreightTaxable"]);
                        oSetupCharge.LaborBucketAmt = Convert.ToSingle(reader["LaborBucketAmt"]);
                        oSetupCharge.LaborBucketPct = Convert.ToSingle(reader["LaborBucketPct"]);
                        oSetupCharge.LaborTaxable = Convert.ToBoolean(reader["LaborTaxable"]);
                        oSetupCharge.MarkupAmt = Convert.ToSingle(reader["MarkupAmt"]);
                        oSetupCharge.MarkupPct = Convert.ToSingle(reader["MarkupPct"]);

                        if (reader["DealerMarkupAmt"] != DBNull.Value)
                            oSetupCharge.DealerMarkupAmt = Convert.ToSingle(reader["DealerMarkupAmt"]);
                        if (reader["DealerMarkupPct"] != DBNull.Value)
                            oSetupCharge.DealerMarkupPct = Convert.ToSingle(reader["DealerMarkupPct"]);

                        oSetupCharge.OriginalDealerPrice = Convert.ToSingle(reader["OriginalDealerPrice"]);
                        oSetupCharge.OverrideDealerPrice = Convert.ToBoolean(reader["OverrideDealerPrice"]);
                        oSetupCharge.Tax1 = Convert.ToDouble(reader["Tax1"]);
                        oSetupCharge.Tax2 = Convert.ToDouble(reader["Tax2"]);
                        oSetupCharge.Tax3 = Convert.ToDouble(reader["Tax3"]);
                        oSetupCharge.Tax4 = Convert.ToDouble(reader["Tax4"]);
                        oSetupCharge.TwoStepMarkupAmt = Convert.ToSingle(reader["TwoStepMarkupAmt"]);
                        // TwoStepMarkupPct is filled from its own TwoStepMarkupPct column.
                        oSetupCharge.TwoStepMarkupPct = Convert.ToSingle(reader["TwoStepMarkupPct"]);
                        oSetupCharge.TwoStepPrice = Convert.ToSingle(reader["TwoStepPrice"]);
                        oSetupCharge.DealerFreight = Convert.ToSingle(reader["DealerFreight"]);
                        oSetupCharge.DealerHandling = Convert.ToSingle(reader["DealerHandling"]);
                        oSetupCharge.DealerMisc = Convert.ToSingle(reader["DealerMisc"]);
                        if (reader["CustomSetupChargeID"] != DBNull.Value)
                            oSetupCharge.CustomSetupChargeID = Convert.ToInt32(reader["CustomSetupChargeID"]);
                        // Enum.ToObject accepts any integer, including values that
                        // CustomSetupChargeType does not define.
                        if (reader["CustomSetupChargeType"] != DBNull.Value)
                            oSetupCharge.CustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), Convert.ToInt32(reader["CustomSetupChargeType"]));
                        if (reader["CustomSetupChargeEdited"] != DBNull.Value)
                            oSetupCharge.CustomSetupChargeEdited = Convert.ToBoolean(reader["CustomSetupChargeEdited"]);

                        #region PH-4442 - tax calculation
                        // The four taxable flags are stored as integers and cast to
                        // TaxCalculationTypes. A NULL leaves the property at its default.
                        if (reader["DealerFreightTaxable"] != DBNull.Value)
                            oSetupCharge.DealerFreightTaxable = (TaxCalculationTypes)Convert.ToInt32(reader["DealerFreightTaxable"]);
                        if (reader["DealerHandlingTaxable"] != DBNull.Value)
                            oSetupCharge.DealerHandlingTaxable = (TaxCalculationTypes)Convert.ToInt32(reader["DealerHandlingTaxable"]);
                        if (reader["DealerMiscTaxable"] != DBNull.Value)
                            oSetupCharge.DealerMiscTaxable = (TaxCalculationTypes)Convert.ToInt32(reader["DealerMiscTaxable"]);
                        if (reader["DealerTaxable"] != DBNull.Value)
                            oSetupCharge.DealerTaxable = (TaxCalculationTypes)Convert.ToInt32(reader["DealerTaxable"]);
                        #endregion

                        #region Surtax Amt
                        if (reader["SurtaxAmount"] != DBNull.Value)
                            oSetupCharge.TotalSurtaxAmt = Convert.ToDecimal(reader["SurtaxAmount"]);
                        #endregion

                        #region  PPLUS-538 - PaperStockBasedTitle
                        if (reader["BrandID"] != DBNull.Value)
                            oSetupCharge.BrandID = Convert.ToInt32(reader["BrandID"]);
                        if (reader["ProductCode"] != DBNull.Value)
                            oSetupCharge.ProductCode = (string)reader["ProductCode"];
                        #endregion
                        #region PH-8089
                        if (reader["DealerVendorID"] != DBNull.Value)
                            oSetupCharge.DealerVendorID = (Guid)reader["DealerVendorID"];
                        #endregion
                        // Line items are fetched for each setup charge, on a separate connection
                        // obtained through m_oRetry rather than on pplusConn, whose reader is
                        // still open here. A quote with N setup charges therefore issues N extra
                        // queries.
                        oSetupCharge.LineItems = GetSetupChargeLineItems(oSetupCharge.SetupChargeID);

                        colSetupCharges.Add(oSetupCharge);
                    }

                    reader.Close();
                }
            }

            return colSetupCharges;
        }

        /// <summary>
        /// Reads only the LineItemID links for one setup charge, on a connection from m_oRetry.
        /// Each SetupChargeLineItem gets just its LineItemID filled. No links yields an empty list.
        /// </summary>
        private SetupChargeLineItemList GetSetupChargeLineItems(Guid SetupChargeID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                SetupChargeLineItemList oItems = new SetupChargeLineItemList();
                using (var command = new SqlCommand("Select LineItemID from QuoteSetupChargesToLineItems where SetupChargeID = @SetupChargeID", conn))
                {
                    // The parameter is typed explicitly as UniqueIdentifier instead of being
                    // inferred from the value.
                    SqlParameter param = new SqlParameter("@SetupChargeID", SqlDbType.UniqueIdentifier);
                    param.Value = SetupChargeID;
                    command.Parameters.Add(param);

                    command.CommandTimeout = CommandTimeOut;
                    command.CommandType = CommandType.Text;
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            var oItem = new SetupChargeLineItem();

                            oItem.LineItemID = reader.GetGuid(0);

                            oItems.Add(oItem);
                        }
                    }
                }

                return oItems;
            });
        }

        /// <summary>
        /// History reads in this group pass straight through to _historyService, with no lock and
        /// no retry wrapper here.
        /// </summary>
        public override HistoryEntryList LoadQuoteHistory(Guid QuoteID)
        {
         return   _historyService.LoadQuoteHistory(QuoteID);
        }

        public override LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID)
        {
            return _historyService.GetLineItemHistoryLineNumbers(QuoteID);
        }
        /// <summary>
        /// majorNumber selects one line-item master's history for the quote. The line-item overload
        /// below adds minorNumber to select a single line.
        /// </summary>
        public override HistoryEntryList LoadLineItemMasterHistory(Guid quoteID, int majorNumber)
        {
                var hl = _historyService.LoadLineItemMasterHistory(quoteID, majorNumber);
                return hl;
        }

        public override HistoryEntryList LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber)
        {
            var hl = _historyService.LoadLineItemHistory(QuoteID, majorNumber, minorNumber);
            return hl;
        }
        /// <summary>
        /// The quote is loaded in full before the transaction starts. A missing quote throws
        /// InvalidDataException and nothing is written. Inside the retried transaction, the earlier
        /// history XML is obtained first and a new XML snapshot is built from the loaded quote.
        /// GenerateQuoteHistory receives both and produces the detail headers copied into he. Only
        /// after that is the new XML saved, followed by the entry itself. So the previous XML is
        /// read before SaveQuoteHistoryXML runs.
        /// </summary>
        public override void SaveResourceSchedulingQuoteNotesHistory(HistoryEntry he, Guid quoteId)
        {

            var oQuote = this.LoadQuote(quoteId);
            if (oQuote != null)
            {

                m_oRetry.ExecuteWithRetry(
                    (pplusConn, trans) =>
                    {
                        /*storing the old quote history : start */
                        var existingData = GetExistingQuote(oQuote.QuotationID, pplusConn, trans);
                        // Gets the stored history XML for the quote, or creates it, using the
                        // existing-quote data read just above.
                        string strquoteHistoryxml = this.LoadOrCreateQuoteHistoryXML(oQuote.QuotationID,
                            existingData, pplusConn, trans);

                        /*storing the old quote history : end */
                        
                        var quoteHistory = _historyService.CreateQuoteHistoryXML(oQuote, pplusConn, trans);
                        #region Quote notes, header and line item histories
                        var outHistory = _historyService.GenerateQuoteHistory(oQuote, quoteHistory, strquoteHistoryxml,
                            he.HistoryAction, pplusConn, trans);
                        he.HistoryEntryDetailHeaderList = outHistory.HistoryEntryDetailHeaderList;

                        #region ASIUPGRADE-1299

                        // Status is read through GetQuoteStatus with only the quote ID. The
                        // current connection and transaction are not passed to it.
                        he.Status = GetQuoteStatus(oQuote.QuotationID);

                        #endregion

                        _historyService.SaveQuoteHistoryXML(oQuote.QuotationID,
                            quoteHistory.GetSerialization(), pplusConn, trans);
                        // The entry is saved with the NewQuoteLastModified value from the
                        // existing-quote data, on the same connection and transaction as the XML.
                        _historyService.SaveQuoteHistory(he, UserID, MachineID,
                            existingData.NewQuoteLastModified, pplusConn, trans);
                        #endregion

                    });
            }
            else
            {
                throw new InvalidDataException(string.Format("quote {0} was not found in the database", quoteId));
            }
        }
        /// <summary>
        /// Saves the entry through _historyService outside any transaction here, passing
        /// DateTime.MinValue as the last-modified value.
        /// </summary>
        public override void SaveQuoteHistory(HistoryEntry he)
        {
           _historyService.SaveQuoteHistory(he,UserID,MachineID, DateTime.MinValue);
        }
        /// <summary>
        /// Does nothing unless quote.RemoveOrderHolds is set. It deletes only the quote's
        /// ExclusiveOrderHold rows and leaves other hold types. It runs inside the caller's
        /// transaction, so the delete is committed or rolled back together with that transaction.
        /// </summary>
        private void UpdateOrderHolds(SqlConnection connection, clsQuotation quote, SqlTransaction trans)
        {
            if (quote.RemoveOrderHolds)
            {
                using (var removeOrderHolds = new SqlCommand("DELETE FROM OrderHolds WHERE QuoteID = @QuoteID AND OrderHoldType = @OrderHoldType", connection, trans))
                {
                    removeOrderHolds.CommandType = CommandType.Text;
                    removeOrderHolds.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
                    removeOrderHolds.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                    // AddWithValue with an enum value infers the parameter type from the enum's
                    // underlying integer type.
                    removeOrderHolds.Parameters.AddWithValue("@OrderHoldType", OrderHoldTypes.ExclusiveOrderHold);

                    removeOrderHolds.ExecuteNonQuery();
                }
            }
        }
        
        /// <summary>
        /// Public wrapper that supplies a retried connection to the private overload of the same
        /// name.
        /// </summary>
        public override QuoteRelationShipList LoadParentQuotes(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return LoadParentQuotes(QuoteID, conn);
            });
        }

        /// <summary>
        /// Removes every InspireUsersToQuotes row for the quote within the caller's transaction.
        /// Deleting zero rows is not treated as an error.
        /// </summary>
        private void RemoveInspireUserLinkageForDeletedQuote(SqlConnection connection, Guid quoteId, SqlTransaction trans)
        {
            using (var command = new SqlCommand("DELETE FROM InspireUsersToQuotes WHERE QuoteID = @QuoteID", connection, trans))
            {
                command.CommandTimeout = CommandTimeOut;
                command.Parameters.AddWithValue("@QuoteID", quoteId);
                command.ExecuteNonQuery();
            }
        }
        
        /// <summary>
        /// Builds one QuoteRelationShip per parent row. ChildID is always the quote passed in, and
        /// ParentID comes from the row, which must be non-NULL for the Guid cast. The text and type
        /// columns are assigned only when non-NULL.
        /// </summary>
        private QuoteRelationShipList LoadParentQuotes(Guid QuoteID, SqlConnection pplusConn)
        {
            QuoteRelationShipList ret = new QuoteRelationShipList();
            using (var cmd = new SqlCommand("LoadParentQuotes", pplusConn))
            {
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.CommandTimeout = CommandTimeOut;
                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    QuoteRelationShip oQuoteRelationShip;

                    while (reader.Read())
                    {
                        oQuoteRelationShip = new QuoteRelationShip();
                        oQuoteRelationShip.ChildID = QuoteID;
                        oQuoteRelationShip.ParentID = (Guid)reader["ParentQuoteID"];
                        if (reader["comment"] != DBNull.Value)
                            oQuoteRelationShip.Comment = (string)reader["comment"];
                        if (reader["Parentquotenumber"] != DBNull.Value)
                            oQuoteRelationShip.ParentQuoteNumber = (string)reader["Parentquotenumber"];
                        if (reader["Childquotenumber"] != DBNull.Value)
                            oQuoteRelationShip.ChildQuoteNumber = (string)reader["Childquotenumber"];

                        #region message portal: new fields of QuoteRelationShip
                        if (reader["ChildType"] != DBNull.Value)
                            oQuoteRelationShip.ChildType = (ChildQuoteTypes)Convert.ToInt32(reader["ChildType"]);
                        if (reader["QuoteName"] != DBNull.Value)
                            oQuoteRelationShip.ChildQuoteName = (string)reader["QuoteName"];
                        #endregion
                        #region    ASIUPGRADE-3329
                        
                        // SortOrderPosition is set to 0 first, so a NULL SortOrder leaves it at 0
                        // rather than at whatever default QuoteRelationShip has.
                        oQuoteRelationShip.SortOrderPosition = 0;
                        if (reader["SortOrder"] != DBNull.Value)
                        oQuoteRelationShip.SortOrderPosition =Convert.ToInt32((reader["SortOrder"]));
                        
                        #endregion
                        ret.Add(oQuoteRelationShip);
                    }
                    reader.Close();
                }
            }
            return ret;
        }

        /// <summary>
        /// Passes null as the child ID to the private LoadChildQuotes, on a connection supplied by
        /// m_oRetry.
        /// </summary>
        public override QuoteRelationShipList LoadChildQuotes(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                return LoadChildQuotes(QuoteID, null, conn);
            });
        }

        /// <summary>
        /// Loads child relationships filtered by both IDs and returns one only when exactly one row
        /// comes back. Zero matches, or two or more, both return null.
        /// </summary>
        public override QuoteRelationShip LoadChildQuote(Guid ParentQuoteID, Guid ChildQuoteID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                QuoteRelationShipList childquotes = null;
                childquotes = LoadChildQuotes(ParentQuoteID, ChildQuoteID, conn);

                if (childquotes.Count == 1)
                {
                    return (QuoteRelationShip)childquotes[0];
                }

                return null;
            });
        }
    }
}
