/*
 * Chooses between the SQL store and Azure blob storage for each history operation, based on the
 * StorageType in the shared configuration. A compressed XML snapshot is written to one store only.
 * On read, blob storage is tried first when Azure is set, and SQL is used when the blob yields
 * nothing. History entries are always saved to and loaded from SQL. With Azure set, each entry's
 * detail header list is first uploaded as its own blob, whose id goes into DetailFK, and on load
 * the details are read back into the entries. The remaining operations pass straight through to
 * the SQL layer.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using System;
using System.Threading.Tasks;
using System.Data.SqlClient;

namespace ZALDETIA.History
{
    public class HistoryService : IHistoryService
    {
        private HistoryServiceConfiguration _config;
        private HistorySQLDataAccess _dataAccess;
        private HistoryDataAccessAzureBlob _azureBlobDataAccess;

        /// <summary>
        /// Both data-access objects receive the same configuration instance, so they see the same
        /// StorageType, Location and connection string.
        /// </summary>
        public HistoryService(HistoryServiceConfiguration config)
        {
            this._config = config;
            this._dataAccess = new HistorySQLDataAccess(config);
            this._azureBlobDataAccess = new HistoryDataAccessAzureBlob(config);


        }

        /// <summary>
        /// The two stores exclude each other here. With Azure set, the connection and transaction
        /// are not used, so the blob write is not part of the SQL transaction and is not undone if
        /// that transaction rolls back.
        /// </summary>
        public void SaveQuoteHistoryXML(System.Guid quoteID, string quoteHistoryXML, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                _azureBlobDataAccess.SaveQuoteHistoryXML(quoteID, quoteHistoryXML);
            }
            else
            {
                _dataAccess.SaveQuoteHistoryXML(quoteID, quoteHistoryXML, sqlConnection, sqlTransaction);
            }
        }

        /// <summary>
        /// The detail is saved first because SaveHistoryDetailData may set he.DetailFK, so the
        /// entry handed to the SQL layer already carries the new id.
        /// </summary>
        public Guid SaveQuoteHistory(HistoryEntry he, Guid userId, Guid machineId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            SaveHistoryDetailData(he, HistoryDataType.QuoteDetail);
            return this._dataAccess.SaveQuoteHistory(he, userId, machineId, quoteLastModified, sqlConnection, sqlTransaction);
        }

        public System.Guid SaveQuoteHistory(HistoryEntry he, System.Guid userId, System.Guid machineId, System.DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.QuoteDetail);
            return this._dataAccess.SaveQuoteHistory(he, userId, machineId, quoteLastModified);
        }

        public System.Guid SaveQuoteHistory(HistoryEntry he, DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.QuoteDetail);
            return _dataAccess.SaveQuoteHistory(he, quoteLastModified);
        }
        /// <summary>
        /// The blob upload for the detail is synchronous; only the SQL save is awaited.
        /// </summary>
        public async System.Threading.Tasks.Task<System.Guid> SaveQuoteHistoryAsync(HistoryEntry he, System.DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.QuoteDetail);
            return await _dataAccess.SaveQuoteHistoryAsync(he, quoteLastModified);
        }

        /// <summary>
        /// An empty or null result from blob storage falls back to SQL, so details held only in SQL
        /// are still found while Azure is configured.
        /// </summary>
        public async Task<string> GetQuoteHistoryDetailAsync(System.Guid quoteId, System.Guid historyDetailId)
        {
            var history = string.Empty;
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                history = await _azureBlobDataAccess.GetHistoryDetailAsync(historyDetailId, HistoryDataType.QuoteDetail);
            }
            if (string.IsNullOrEmpty(history))
            {
                history = await _dataAccess.GetQuoteHistoryDetailAsync(quoteId, historyDetailId);
            }
            return history;
        }



        /// <summary>
        /// Null from the blob means not found; the SQL read then runs inside the given connection
        /// and transaction.
        /// </summary>
        public byte[] GetQuoteHistoryXMLComp(Guid quoteId, SqlConnection conn, SqlTransaction trans)
        {
            byte[] historyBytes = null;
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                historyBytes = _azureBlobDataAccess.GetQuoteHistoryXMLComp(quoteId);
            }
            if (historyBytes == null)
            {
                historyBytes = _dataAccess.GetQuoteHistoryXMLComp(quoteId, conn, trans);
            }
            return historyBytes;
        }

        /// <summary>
        /// Entries come from SQL. With Azure set, each entry with a non-empty DetailFK has its
        /// detail list filled from its blob in place before the list is returned.
        /// </summary>
        public HistoryEntryList LoadQuoteHistory(Guid quoteId)
        {
            var result = _dataAccess.LoadQuoteHistory(quoteId);
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                _azureBlobDataAccess.LoadHistoryDetailData(result, HistoryDataType.QuoteDetail);
            }
            return result;
        }
        /// <summary>
        /// Only the SQL load is awaited; the blob detail loading that follows runs synchronously.
        /// </summary>
        public async Task<HistoryEntryList> LoadQuoteHistoryAsync(Guid quoteId)
        {
            var result = await _dataAccess.LoadQuoteHistoryAsync(quoteId);
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                _azureBlobDataAccess.LoadHistoryDetailData(result, HistoryDataType.QuoteDetail);
            }
            return result;
        }


        /// <summary>
        /// Same pattern as LoadQuoteHistory, using the line item master detail folder.
        /// </summary>
        public HistoryEntryList LoadLineItemMasterHistory(System.Guid quoteID, int majorNumber)
        {

                var result = _dataAccess.LoadLineItemMasterHistory(quoteID, majorNumber);
                if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
                {
                    _azureBlobDataAccess.LoadHistoryDetailData(result, HistoryDataType.LineItemMasterDetail);
                }
                return result;
   
        }

        /// <summary>
        /// Same blob-then-SQL fallback as GetQuoteHistoryXMLComp, under the line item master
        /// folder.
        /// </summary>
        public System.Byte[] GetLineItemMasterHistoryXMLComp(System.Guid lineItemMasterID, SqlConnection conn, SqlTransaction trans)
        {
            byte[] historyBytes = null;
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                historyBytes = _azureBlobDataAccess.GetLineItemMasterHistoryXMLComp(lineItemMasterID);
            }
            if (historyBytes == null)
            {
                historyBytes = _dataAccess.GetLineItemMasterHistoryXMLComp(lineItemMasterID, conn, trans);
            }
            return historyBytes;
        }

        /// <summary>
        /// As with SaveQuoteHistoryXML, only one store is written and the SQL transaction is not
        /// used on the Azure branch.
        /// </summary>
        public void SaveLineItemMasterHistoryXML(System.Guid lineItemMasterID, string lineItemMasterHistoryXML, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                _azureBlobDataAccess.SaveLineItemMasterHistoryXML(lineItemMasterID, lineItemMasterHistoryXML);
            }
            else
            {
                _dataAccess.SaveLineItemMasterHistoryXML(lineItemMasterID, lineItemMasterHistoryXML, sqlConnection, sqlTransaction);
            }
        }

        /// <summary>
        /// Detail blob first, so DetailFK is set before the SQL save.
        /// </summary>
        public int SaveLineItemMasterHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemMasterDetail);
            return _dataAccess.SaveLineItemMasterHistory(he, userId, quoteLastModified, sqlConnection, sqlTransaction);
        }
        public async System.Threading.Tasks.Task<int> SaveLineItemMasterHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemMasterDetail);
            return await _dataAccess.SaveLineItemMasterHistoryAsync(he, quoteLastModified);
        }


        public HistoryEntryList LoadLineItemHistory(System.Guid QuoteID, int majorNumber, int minorNumber)
        {
            var result = _dataAccess.LoadLineItemHistory(QuoteID, majorNumber, minorNumber);
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                _azureBlobDataAccess.LoadHistoryDetailData(result, HistoryDataType.LineItemDetail);
            }
            return result;
        }
        /// <summary>
        /// Entries come from SQL alone; no blob detail is loaded here, unlike
        /// LoadLineItemMasterHistory.
        /// </summary>
        public async Task<HistoryEntryList> GetLineItemMasterHistoryAsync(Guid lineItemMasterId)
        {
            return await _dataAccess.GetLineItemMasterHistoryAsync(lineItemMasterId);
        }

        /// <summary>
        /// Blob first when Azure is set, then SQL when the blob result is empty.
        /// </summary>
        public async Task<string> GetLineItemMasterHistoryDetailAsync(Guid lineItemMasterId, Guid historyDetailId)
        {
            var history = string.Empty;
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                history = await _azureBlobDataAccess.GetHistoryDetailAsync(historyDetailId, HistoryDataType.LineItemMasterDetail);
            }
            if (string.IsNullOrEmpty(history))
            {
                history = await _dataAccess.GetLineItemMasterHistoryDetailAsync(lineItemMasterId, historyDetailId);
            }
            return history;
        }

        /// <summary>
        /// Entries come from SQL alone; details are not filled from blob storage here.
        /// </summary>
        public async Task<HistoryEntryList> GetLineItemHistoryAsync(Guid lineItemId)
        {
            return await _dataAccess.GetLineItemHistoryAsync(lineItemId);
        }

        /// <summary>
        /// Same fallback as the other detail reads, using the line item detail folder.
        /// </summary>
        public async Task<string> GetLineItemHistoryDetailAsync(Guid lineItemId, Guid historyDetailId)
        {
            var history = string.Empty;
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure)
            {
                history = await _azureBlobDataAccess.GetHistoryDetailAsync(historyDetailId, HistoryDataType.LineItemDetail);
            }
            if (string.IsNullOrEmpty(history))
            {
                history = await _dataAccess.GetLineItemHistoryDetailAsync(lineItemId, historyDetailId);

            }
            return history;
        }

        /// <summary>
        /// Each overload below uploads the detail before the SQL save, for the same DetailFK reason
        /// as SaveQuoteHistory.
        /// </summary>
        public int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemDetail);
            return this._dataAccess.SaveLineItemHistory(he, userId, quoteLastModified);
        }

        public int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemDetail);
            return this._dataAccess.SaveLineItemHistory(he, userId, quoteLastModified, sqlConnection, sqlTransaction);
        }

        public int SaveLineItemHistory(HistoryEntryLineItem he, DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemDetail);
            return this._dataAccess.SaveLineItemHistory(he, quoteLastModified);
        }
        public async System.Threading.Tasks.Task<int> SaveLineItemHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified)
        {
            SaveHistoryDetailData(he, HistoryDataType.LineItemDetail);
            return await _dataAccess.SaveLineItemHistoryAsync(he, quoteLastModified);
        }

        /// <summary>
        /// Uploads only when Azure is set and the entry has at least one detail header; otherwise
        /// DetailFK keeps whatever value it had. Each upload assigns a fresh Guid, so saving the
        /// same entry twice points DetailFK at the newer blob.
        /// </summary>
        private void SaveHistoryDetailData(HistoryEntry he, HistoryDataType historyType)
        {
            if (_config.StorageType == ApplicationConfiguration.BlobStorageType.Azure && he.HistoryEntryDetailHeaderList.Count > 0)
            {
                he.DetailFK = _azureBlobDataAccess.SaveHistoryDetailData(he, historyType);
            }
        }

        /// <summary>
        /// Builds a QuoteLocked entry with a new id and sequence 0, then saves it straight to SQL
        /// with DateTime.MinValue as the last-modified time. When locked is false, the note records
        /// lastServerUpdate, and a non-empty source is stored in AdditionalDetail. When locked is
        /// true, only a fixed note is set. No detail blob is written, since SaveHistoryDetailData
        /// is not called.
        /// </summary>
        public void CreateLockQuoteHistory(bool locked, System.Guid quoteID, System.Guid userId, System.Guid machineId, System.DateTime lastServerUpdate, string source = "Source not set")
        {
            HistoryEntry _he = new HistoryEntry();
            _he.QuoteID = quoteID;
            _he.ID = System.Guid.NewGuid();
            _he.HistoryAction = ZALDETIA.CommonLibrary.Quotation.HistoryAction.QuoteLocked;

            if (locked)
            {
                _he.Note = "Quote unlocked";
            }
            else
            {
                _he.Note = String.Format("Warning - LastServerUpdate reset: {0}", lastServerUpdate);
                if (!String.IsNullOrEmpty(source))
                {
                    _he.AdditionalDetail = source;
                }
            }

            _he.QuoteID = quoteID;
            _he.Sequence = 0;
            this._dataAccess.SaveQuoteHistory(_he, userId, machineId, DateTime.MinValue);
        }

        /// <summary>
        /// This and the members that follow, down to CreateLineItemMasterHistoryXML, delegate
        /// unchanged to the SQL layer whatever StorageType is set; SaveQuoteHistory below also
        /// uploads detail first.
        /// </summary>
        public ZALDETIA.CommonLibrary.LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID)
        {
            return this._dataAccess.GetLineItemHistoryLineNumbers(QuoteID);
        }

        public byte[] LoadAttributeHistoryXml(Guid lineitemMasterId, string hashCode, int checkDigit, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            return _dataAccess.LoadAttributeHistoryXml(lineitemMasterId, hashCode, checkDigit, sqlConnection, sqlTransaction);
        }

        public void SaveQuoteHistoryOnStatusUpdate(System.Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus qs, System.Guid userId, System.Guid machineId, string note)
        {
            this._dataAccess.SaveQuoteHistoryOnStatusUpdate(QuoteID, qs, userId, machineId, note);
        }

        public void PostEngineeringFinishedMessageHistory(System.Guid quoteId, System.Guid userId, System.Guid machineId)
        {
            this._dataAccess.PostEngineeringFinishedMessageHistory(quoteId, userId, machineId);
        }

        /// <summary>
        /// The detail goes to blob first, so historyEntry carries its DetailFK into the SQL save of
        /// the quote.
        /// </summary>
        public void SaveQuoteHistory(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, HistoryEntry historyEntry)
        {
            SaveHistoryDetailData(historyEntry, HistoryDataType.QuoteDetail);
            this._dataAccess.SaveQuoteHistory(quote, historyEntry);
        }

        public void InsertQuoteHistoriesAfterFinishedProcessing(System.Guid quoteID, ZALDETIA.CommonLibrary.Quotation.QuoteStatus quoteStatus, DateTime lastServerUpdate)
        {
            this._dataAccess.InsertQuoteHistoriesAfterFinishedProcessing(quoteID, quoteStatus, lastServerUpdate);
        }

        public QuoteHistory CreateQuoteHistoryXML(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, SqlConnection conn, SqlTransaction trans)
        {
            return this._dataAccess.CreateQuoteHistoryXML(quote, conn, trans);
        }

        public ZALDETIA.CommonLibrary.Quotation.HistoryEntry GenerateQuoteHistory(ZALDETIA.CommonLibrary.Quotation.clsQuotation newQuote, QuoteHistory newQuoteHistory, string oldQuoteHistoryXML, ZALDETIA.CommonLibrary.Quotation.HistoryAction? overrideHistoryAction, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            return this._dataAccess.GenerateQuoteHistory(newQuote, newQuoteHistory, oldQuoteHistoryXML, overrideHistoryAction, sqlConnection, sqlTransaction);
        }

        public ZALDETIA.CommonLibrary.Quotation.HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, string oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, ZALDETIA.CommonLibrary.Quotation.HistoryAction? overrideHistoryAction, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            return this._dataAccess.GenerateLineItemMasterHistory(quoteID, parentID, lim, newLIMHistory, oldLIMHistory, hc, oldAttributeXML, newAttributeXML, overrideHistoryAction, sqlConnection, sqlTransaction);
        }

        public ZALDETIA.CommonLibrary.Quotation.HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, ZALDETIA.CommonLibrary.Quotation.HistoryAction? overrideHistoryAction)
        {
            return this._dataAccess.GenerateLineItemMasterHistory(quoteID, parentID, lim, newLIMHistory, oldLIMHistory, hc, oldAttributeXML, newAttributeXML, overrideHistoryAction);
        }

        public ZALDETIA.CommonLibrary.Quotation.HistoryEntryList GenerateDeletedLineItemMasterHistory(ZALDETIA.CommonLibrary.Quotation.clsQuotation newQuote, Guid quoteHistoryID)
        {
            return this._dataAccess.GenerateDeletedLineItemMasterHistory(newQuote, quoteHistoryID);
        }

        public LineItemMasterHistory CreateLineItemMasterHistoryXML(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
        {
            return this._dataAccess.CreateLineItemMasterHistoryXML(lineItemMaster, sqlConnection, sqlTransaction);
        }

        /// <summary>
        /// Always targets blob storage, whatever StorageType says; true means the read-back bytes
        /// matched the item.
        /// </summary>
        public bool SaveHistoryItemToCloud(HistoryDataItem historyData)
        {
            return _azureBlobDataAccess.SaveHistoryItemToCloud(historyData);
        }

        /// <summary>
        /// Delegates to SQL alone; nothing here checks that a blob copy exists.
        /// </summary>
        public bool DeleteHistoryItemFromSQL(HistoryDataItem historyData)
        {
            return _dataAccess.DeleteHistoryItemFromSQL(historyData);
        }
    }
}
