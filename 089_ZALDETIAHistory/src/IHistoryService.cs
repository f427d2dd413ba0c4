/*
 * Declares the contract for saving and loading history records for quotes, line item masters and
 * line items, plus two small enums that classify history data. Many save operations come in
 * overloads that either take a caller-supplied SqlConnection and SqlTransaction or take neither,
 * and several have Task-returning async counterparts. Quote saves return a Guid, line item and
 * line item master saves return an int, compressed XML snapshots come back as byte arrays and
 * detail loads as strings.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using System;
using System.Data.SqlClient;
using System.Threading.Tasks;

namespace ZALDETIA.History
{
    /// <summary>
    /// Every member has an explicit value, so inserting or reordering members leaves the numbers of
    /// existing members unchanged; any integer stored from this enum keeps its meaning only while
    /// these numbers stay fixed.
    /// </summary>
    public enum HistoryDataType
    {
        QuoteHistoryXMLComp = 0,
        QuoteDetail = 1,
        LineItemMasterHistoryXMLComp = 2,
        LineItemMasterDetail = 3,
        LineItemDetail = 4
    }

    /// <summary>
    /// General is 0, which is also default(HistoryGroupTypes) and the value of any unassigned field
    /// of this type.
    /// </summary>
    public enum HistoryGroupTypes
    {
        General = 0,
    }

    public interface IHistoryService
    {
        /// <summary>
        /// These three synchronous quote-save overloads differ only in context: this one takes user
        /// and machine ids, the next also takes the caller's connection and transaction, and the
        /// third takes neither id.
        /// </summary>
        Guid SaveQuoteHistory(HistoryEntry he, Guid userId, Guid machineId, DateTime quoteLastModified);

        Guid SaveQuoteHistory(HistoryEntry he, Guid userId, Guid machineId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        Guid SaveQuoteHistory(HistoryEntry he, DateTime quoteLastModified);

        /// <summary>
        /// Async counterpart of the overload above that takes only the entry and the quote's
        /// last-modified time.
        /// </summary>
        Task<Guid> SaveQuoteHistoryAsync(HistoryEntry he, DateTime quoteLastModified);

        void SaveQuoteHistoryXML(Guid quoteID, string quoteHistoryXML, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        HistoryEntryList LoadLineItemMasterHistory(Guid quoteID, int majorNumber);

        byte[] GetLineItemMasterHistoryXMLComp(Guid lineItemMasterID, SqlConnection conn, SqlTransaction trans);

        void SaveLineItemMasterHistoryXML(Guid lineItemMasterID, string lineItemMasterHistoryXML, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        int SaveLineItemMasterHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        HistoryEntryList LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber);

        int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified);

        int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        /// <summary>
        /// The source default is a constant compiled into each call site, so changing it reaches
        /// existing callers only after they are recompiled.
        /// </summary>
        void CreateLockQuoteHistory(bool locked, Guid quoteID, Guid userId, Guid machineId, DateTime LastServerUpdate, string source = "Source not set");

        LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID);

        byte[] LoadAttributeHistoryXml(Guid lineitemMasterId, string hashCode, int checkDigit, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        void SaveQuoteHistoryOnStatusUpdate(Guid QuoteID, QuoteStatus qs, Guid userId, Guid machineId, string note);

        void PostEngineeringFinishedMessageHistory(Guid quoteId, Guid userId, Guid machineId);

        void SaveQuoteHistory(clsQuotation quote, HistoryEntry historyEntry);

        void InsertQuoteHistoriesAfterFinishedProcessing(Guid quoteID, QuoteStatus quoteStatus, DateTime lastServerUpdate);

        int SaveLineItemHistory(HistoryEntryLineItem he, DateTime quoteLastModified);

        Task<int> SaveLineItemHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified);

        Task<int> SaveLineItemMasterHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified);

        Task<string> GetQuoteHistoryDetailAsync(Guid quoteId, Guid historyDetailId);

        Task<HistoryEntryList> GetLineItemMasterHistoryAsync(Guid lineItemMasterId);

        Task<string> GetLineItemMasterHistoryDetailAsync(Guid lineItemMasterId, Guid historyDetailId);

        Task<HistoryEntryList> GetLineItemHistoryAsync(Guid lineItemId);

        Task<string> GetLineItemHistoryDetailAsync(Guid lineItemId, Guid historyDetailId);

        HistoryEntryList LoadQuoteHistory(Guid quoteId);

        Task<HistoryEntryList> LoadQuoteHistoryAsync(Guid quoteId);

        QuoteHistory CreateQuoteHistoryXML(clsQuotation quote, SqlConnection conn, SqlTransaction trans);

        /// <summary>
        /// The old history arrives as an XML string while the new one is an already built
        /// QuoteHistory, the type CreateQuoteHistoryXML returns; overrideHistoryAction is nullable,
        /// so null may be passed.
        /// </summary>
        HistoryEntry GenerateQuoteHistory(clsQuotation newQuote, QuoteHistory newQuoteHistory, string oldQuoteHistoryXML, HistoryAction? overrideHistoryAction, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        byte[] GetQuoteHistoryXMLComp(Guid quoteId, SqlConnection conn, SqlTransaction trans);

        HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, string oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        /// <summary>
        /// Differs from the overload above by taking the old history as a LineItemMasterHistory
        /// object instead of a string, and by taking no connection or transaction.
        /// </summary>
        HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, LineItemMasterHashCode hc, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction);

        HistoryEntryList GenerateDeletedLineItemMasterHistory(clsQuotation newQuote, Guid quoteHistoryID);

        LineItemMasterHistory CreateLineItemMasterHistoryXML(clsLineItemMaster lineItemMaster, SqlConnection sqlConnection, SqlTransaction sqlTransaction);

        /// <summary>
        /// Both take the same HistoryDataItem and report their outcome as a bool.
        /// </summary>
        bool SaveHistoryItemToCloud(HistoryDataItem historydata);

        bool DeleteHistoryItemFromSQL(HistoryDataItem historydata);

    }
}
