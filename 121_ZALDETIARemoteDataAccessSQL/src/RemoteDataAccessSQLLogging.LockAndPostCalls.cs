/*
 * Wraps each data-access call in a LogMethod scope and passes it unchanged to the inner object
 * held in m_oRemoteDataAccessSQL. Every override here has the same shape: it builds a LogMethod
 * from the inner object's MachineID, UserID and ConnectionString plus a literal method name, makes
 * the same call on the inner object with the same arguments, and returns that result. The using
 * block disposes the scope when the inner call ends, whether it returns or throws, so an exception
 * reaches the caller only after disposal. No argument is checked or changed here, and out and ref
 * values flow straight back to the caller.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

namespace ZALDETIA.RemoteDataAccessSQL
{
    internal partial class RemoteDataAccessSQLLogging : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Passes the display-field metadata, quote limit, ID list and related-quote flag through
        /// unchanged. A zero or negative limit, or an empty or null QuoteIDs list, is not checked
        /// here, so the caller gets whatever the inner object does with it.
        /// </summary>
        public override ProjectGridDisplayQuoteInfoList LoadQuoteDisplayInfo(DisplayFieldMetaDataList metaData, int numberOfQuotesLimit, List<Guid> QuoteIDs, bool loadRelatedQuotes)
        {
            // The three identity values are read from the inner object on every call, not cached
            // here. A later change to its MachineID, UserID or ConnectionString therefore shows up
            // in the next scope that is built.
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuoteDisplayInfo"))
            {
                // Returning from inside the using block computes the inner result first, then
                // disposes the scope, then hands the value back. The scope therefore spans the
                // whole inner call.
                return m_oRemoteDataAccessSQL.LoadQuoteDisplayInfo(metaData, numberOfQuotesLimit, QuoteIDs, loadRelatedQuotes);
            }
        }

        /// <summary>
        /// Keeps the parameter name QuoteID and type System.Guid exactly as the overridden
        /// signature needs. The Guid is passed through as given, including Guid.Empty.
        /// </summary>
        public override HistoryEntryList LoadQuoteHistory(System.Guid QuoteID)
        {
            // The name is a string literal, not derived from the method, so renaming this override
            // leaves the text given to the scope unchanged. The literal has to be kept in step by
            // hand.
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuoteHistory"))
            {
                return m_oRemoteDataAccessSQL.LoadQuoteHistory(QuoteID);
            }
        }

        /// <summary>
        /// Returns the inner object's clsQuotation as the inner call produced it, with no null
        /// check. A quote that is not found surfaces however the inner method reports it.
        /// </summary>
        public override clsQuotation LoadQuoteWithoutLineInformation(Guid quoteId)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadQuoteWithoutLineInformation"))
            {
                return m_oRemoteDataAccessSQL.LoadQuoteWithoutLineInformation(quoteId);
            }
        }

        /// <summary>
        /// The userID parameter is separate from m_oRemoteDataAccessSQL.UserID. The parameter goes
        /// to the inner query, while the inner object's own UserID only feeds the LogMethod scope.
        /// </summary>
        public override List<ResourceSchedulingClassLibrary.ResourceGroup> LoadResourceGroups(Guid userID, int licenseID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadResourceGroups"))
            {
                return m_oRemoteDataAccessSQL.LoadResourceGroups(userID, licenseID);
            }
        }

        /// <summary>
        /// Forwards a ship-address Guid and returns the inner list itself. Whether an address with
        /// no associations yields an empty list or null is decided by the inner call.
        /// </summary>
        public override List<ClientShippingCalendarAssociation> LoadShippingCalendarAssociationByClientShipAddress(System.Guid ClientShipAddressID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadShippingCalendarAssociationByClientShipAddress"))
            {
                return m_oRemoteDataAccessSQL.LoadShippingCalendarAssociationByClientShipAddress(ClientShipAddressID);
            }
        }

        /// <summary>
        /// Single-Guid lookup passed straight through, returning a ShippingCalendar object from the
        /// inner call.
        /// </summary>
        public override ShippingCalendar LoadShippingCalendarRowsByShippingCalendarID(System.Guid CalendarID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadShippingCalendarRowsByShippingCalendarID"))
            {
                return m_oRemoteDataAccessSQL.LoadShippingCalendarRowsByShippingCalendarID(CalendarID);
            }
        }

        /// <summary>
        /// appPath and tableID reach the inner call as given, and the returned string is passed
        /// back untouched, including null or empty.
        /// </summary>
        public override string LoadSupportData(string appPath, Guid tableID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadSupportData"))
            {
                return m_oRemoteDataAccessSQL.LoadSupportData(appPath, tableID);
            }
        }

        /// <summary>
        /// All four arguments, including the CultureInfo, are forwarded in order. The DataSet comes
        /// back exactly as the inner call built it; this wrapper adds no rows, tables or copy.
        /// </summary>
        public override DataSet LoadTranslationData(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo CultureInfo)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadTranslationData"))
            {
                return m_oRemoteDataAccessSQL.LoadTranslationData(Table, KeyColumns, TranslationColumns, CultureInfo);
            }
        }

        /// <summary>
        /// hashCode and checkDigit are not validated here. The byte array, empty or null, is
        /// returned as the inner object gave it.
        /// </summary>
        public override byte[] LoadUnitConfigHash(string hashCode, int checkDigit)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadUnitConfigHash"))
            {
                return m_oRemoteDataAccessSQL.LoadUnitConfigHash(hashCode, checkDigit);
            }
        }

        /// <summary>
        /// Even a call with no arguments gets its own scope, so the wrapper behaves the same across
        /// the whole surface.
        /// </summary>
        public override WorkflowGrpList LoadWorkflowGroup()
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadWorkflowGroup"))
            {
                return m_oRemoteDataAccessSQL.LoadWorkflowGroup();
            }
        }

        /// <summary>
        /// StatusIDs is a single string handed through unparsed; any splitting or format rules
        /// belong to the inner call.
        /// </summary>
        public override WorkflowInfoList LoadWorkflowInfo(string StatusIDs)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadWorkflowInfo"))
            {
                return m_oRemoteDataAccessSQL.LoadWorkflowInfo(StatusIDs);
            }
        }

        /// <summary>
        /// The int type is forwarded without a range check, so an undefined value reaches the inner
        /// query unchanged.
        /// </summary>
        public override WorkflowStatusList LoadWorkflowStatus(int type)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LoadWorkflowStatus"))
            {
                return m_oRemoteDataAccessSQL.LoadWorkflowStatus(type);
            }
        }

        /// <summary>
        /// Lock result is the inner bool, unchanged. This wrapper holds no lock state of its own,
        /// so repeated calls depend only on the inner object.
        /// </summary>
        public override bool LockQuoteExclusive(System.Guid quoteID, System.Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LockQuoteExclusive"))
            {
                return m_oRemoteDataAccessSQL.LockQuoteExclusive(quoteID, userID);
            }
        }

        /// <summary>
        /// newLock is assigned only by the inner call through the out argument. This wrapper gives
        /// it no default and never reads it, so the caller sees exactly what the inner method
        /// wrote.
        /// </summary>
        public override bool LockQuoteOrContinueLock(System.Guid quoteID, System.Guid userID, out bool newLock)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LockQuoteOrContinueLock"))
            {
                // Because the out variable is passed directly, C# requires the inner call to
                // assign it before returning normally. If the inner call throws, the caller's
                // variable should not be relied on.
                return m_oRemoteDataAccessSQL.LockQuoteOrContinueLock(quoteID, userID, out newLock);
            }
        }

        /// <summary>
        /// LockKey is another out value filled only by the inner call. serverProcessingLockID and
        /// QuoteNumber pass through unchanged.
        /// </summary>
        public override bool LockRestoreQuote(string QuoteNumber, int serverProcessingLockID, out int LockKey)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "LockRestoreQuote"))
            {
                return m_oRemoteDataAccessSQL.LockRestoreQuote(QuoteNumber, serverProcessingLockID, out LockKey);
            }
        }

        /// <summary>
        /// A void pass-through: the scope ends when the inner call returns, and there is no result
        /// to hand back.
        /// </summary>
        public override void MarkLineItemMasterUpdatePKResultAsViewed(Guid LineItemMasterID, bool Viewed)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "MarkLineItemMasterUpdatePKResultAsViewed"))
            {
                m_oRemoteDataAccessSQL.MarkLineItemMasterUpdatePKResultAsViewed(LineItemMasterID, Viewed);
            }
        }

        /// <summary>
        /// Takes no arguments and returns nothing, so the scope brackets only the inner side
        /// effect.
        /// </summary>
        public override void MarkPKBrandVersionsForPurging()
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "MarkPKBrandVersionsForPurging"))
            {
                m_oRemoteDataAccessSQL.MarkPKBrandVersionsForPurging();
            }
        }

        /// <summary>
        /// The count is the inner int returned unchanged; this layer applies no clamping or
        /// default.
        /// </summary>
        public override int MessageOfTheDayCount(System.Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "MessageOfTheDayCount"))
            {
                return m_oRemoteDataAccessSQL.MessageOfTheDayCount(userID);
            }
        }

        /// <summary>
        /// Both ids pass straight through. Whether a missing test or group throws or is ignored is
        /// decided by the inner call.
        /// </summary>
        public override void MovePKTest(int PKTestID, int GroupID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "MovePKTest"))
            {
                m_oRemoteDataAccessSQL.MovePKTest(PKTestID, GroupID);
            }
        }

        /// <summary>
        /// This overload and the paged one below both give the scope the same literal,
        /// "PerformContactSearch", so the name alone cannot tell which one ran.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PerformContactSearch"))
            {
                return m_oRemoteDataAccessSQL.PerformContactSearch(searchList);
            }
        }

        /// <summary>
        /// maxPage is passed by ref, so its value goes into the inner call and any update comes
        /// back to the caller. currentPage, contactsPerPage, orderBy and ascending are forwarded
        /// unchecked; a zero page size or empty orderBy is left to the inner code.
        /// </summary>
        public override ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PerformContactSearch"))
            {
                return m_oRemoteDataAccessSQL.PerformContactSearch(searchList, currentPage, contactsPerPage, orderBy, ascending, ref maxPage);
            }
        }

        /// <summary>
        /// Three lookup keys are forwarded in order, and the bool answer is returned unchanged.
        /// </summary>
        public override bool PKBrandHasDLLListFile(System.Guid ConfiguratorID, int PKVersion, int BrandID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKBrandHasDLLListFile"))
            {
                return m_oRemoteDataAccessSQL.PKBrandHasDLLListFile(ConfiguratorID, PKVersion, BrandID);
            }
        }

        /// <summary>
        /// Shares the literal "PKGroupExists" with the name-and-client overload below. Scopes from
        /// both look alike.
        /// </summary>
        public override bool PKGroupExists(int PKTestGroupID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKGroupExists"))
            {
                return m_oRemoteDataAccessSQL.PKGroupExists(PKTestGroupID);
            }
        }

        /// <summary>
        /// The Name string and clientID go through as given. Case, whitespace and null handling are
        /// up to the inner call.
        /// </summary>
        public override bool PKGroupExists(string Name, System.Guid clientID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKGroupExists"))
            {
                return m_oRemoteDataAccessSQL.PKGroupExists(Name, clientID);
            }
        }

        /// <summary>
        /// The id-based existence check and the name-based one below share one literal, the same
        /// pattern as PKGroupExists.
        /// </summary>
        public override bool PKTestExists(int PKTestID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKTestExists"))
            {
                return m_oRemoteDataAccessSQL.PKTestExists(PKTestID);
            }
        }

        public override bool PKTestExists(string Name, System.Guid clientID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKTestExists"))
            {
                return m_oRemoteDataAccessSQL.PKTestExists(Name, clientID);
            }
        }

        /// <summary>
        /// name, id and type are all forwarded. The uniqueness rule, such as whether id excludes
        /// the record itself, is applied by the inner call.
        /// </summary>
        public override bool PKTestTemplateNameUnique(string name, int id, PKAutomationTemplateTypeEnum type)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PKTestTemplateNameUnique"))
            {
                return m_oRemoteDataAccessSQL.PKTestTemplateNameUnique(name, id, type);
            }
        }

        /// <summary>
        /// LastServerUpdate is passed as given, with no conversion of DateTimeKind here.
        /// </summary>
        public override void PostCancelQuoteMessage(Guid QuoteID, string QuoteNumber, System.DateTime LastServerUpdate)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostCancelQuoteMessage"))
            {
                m_oRemoteDataAccessSQL.PostCancelQuoteMessage(QuoteID, QuoteNumber, LastServerUpdate);
            }
        }

        public override void PostDeleteQuoteMessage(Guid QuoteID, string QuoteNumber)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostDeleteQuoteMessage"))
            {
                m_oRemoteDataAccessSQL.PostDeleteQuoteMessage(QuoteID, QuoteNumber);
            }
        }

        /// <summary>
        /// This overload and the next two all give the scope the literal
        /// "PostDownloadQuoteMessage". They differ only in which arguments reach the inner object:
        /// a whole quote, a Guid, or a Guid and number.
        /// </summary>
        public override void PostDownloadQuoteMessage(clsQuotation oQuote)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostDownloadQuoteMessage"))
            {
                m_oRemoteDataAccessSQL.PostDownloadQuoteMessage(oQuote);
            }
        }

        /// <summary>
        /// Guid-only variant; the inner overload chosen is the one taking a single Guid.
        /// </summary>
        public override void PostDownloadQuoteMessage(Guid QuoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostDownloadQuoteMessage"))
            {
                m_oRemoteDataAccessSQL.PostDownloadQuoteMessage(QuoteID);
            }
        }

        /// <summary>
        /// UserQuoteNumber is forwarded untouched alongside the Guid, selecting the two-argument
        /// inner overload.
        /// </summary>
        public override void PostDownloadQuoteMessage(Guid QuoteID, string UserQuoteNumber)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostDownloadQuoteMessage"))
            {
                m_oRemoteDataAccessSQL.PostDownloadQuoteMessage(QuoteID, UserQuoteNumber);
            }
        }

        public override void PostEngineeringFinishedMessage(clsQuotation oQuote)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostEngineeringFinishedMessage"))
            {
                m_oRemoteDataAccessSQL.PostEngineeringFinishedMessage(oQuote);
            }
        }

        /// <summary>
        /// Six arguments are forwarded in order, including the two display flags and userID, with
        /// no defaults filled in here.
        /// </summary>
        public override void PostMessageForQuote(Guid QuoteID, string Message, string MessageName, bool BackGroundProcessing, bool DisplayMessageToUser, Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostMessageForQuote"))
            {
                m_oRemoteDataAccessSQL.PostMessageForQuote(QuoteID, Message, MessageName, BackGroundProcessing, DisplayMessageToUser, userID);
            }
        }

        public override void PostQuotePendingVerificationMessage(Guid QuoteID, string QuoteNumber, DateTime LastServerUpdate, Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostQuotePendingVerificationMessage"))
            {
                m_oRemoteDataAccessSQL.PostQuotePendingVerificationMessage(QuoteID, QuoteNumber, LastServerUpdate, userID);
            }
        }

        public override void PostQuoteVerificationCompleteMessage(clsQuotation Quote)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostQuoteVerificationCompleteMessage"))
            {
                m_oRemoteDataAccessSQL.PostQuoteVerificationCompleteMessage(Quote);
            }
        }

        /// <summary>
        /// Unlike most Post calls here, this one returns a bool, and the inner result is passed
        /// back unchanged. updateFields is forwarded as the same list reference, so the inner call
        /// may see or change the caller's list.
        /// </summary>
        public override bool PostUpdateQuoteFieldsMessage(Guid quoteID, Guid userIDtoSkip, string quoteNumber, clsNameValueList updateFields, bool backgroundProcessing, bool displayMessageToUser, DateTime lastServerUpdate)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostUpdateQuoteFieldsMessage"))
            {
                return m_oRemoteDataAccessSQL.PostUpdateQuoteFieldsMessage(quoteID, userIDtoSkip, quoteNumber, updateFields, backgroundProcessing, displayMessageToUser, lastServerUpdate);
            }
        }

        /// <summary>
        /// The literal repeats the method name character for character, so the text given to the
        /// scope matches the override's own name.
        /// </summary>
        public override void PostUpdateQuoteVerificationFieldsMssage(Guid QuoteID, string QuoteNumber, Guid VerificationStatusModifiedUserID, Guid VerificationCompletedUserID, QuoteVerificationStatuses VerificationStatus, DateTime LastServerUpdate)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PostUpdateQuoteVerificationFieldsMssage"))
            {
                m_oRemoteDataAccessSQL.PostUpdateQuoteVerificationFieldsMssage(QuoteID, QuoteNumber, VerificationStatusModifiedUserID, VerificationCompletedUserID, VerificationStatus, LastServerUpdate);
            }
        }

        /// <summary>
        /// Both dates are supplied by the caller; the wrapper does not take the current time
        /// itself, so CurrentDate is whatever was passed.
        /// </summary>
        public override bool PromotionsOutOfDate(System.Guid ClientID, System.DateTime LastCheckedDate, System.DateTime CurrentDate)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "PromotionsOutOfDate"))
            {
                return m_oRemoteDataAccessSQL.PromotionsOutOfDate(ClientID, LastCheckedDate, CurrentDate);
            }
        }

        /// <summary>
        /// The ChildQuoteTypes value is forwarded without checking that it is a defined member.
        /// </summary>
        public override int QuoteChildCountByChildType(Guid oQuoteID, ChildQuoteTypes eType)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteChildCountByChildType"))
            {
                return m_oRemoteDataAccessSQL.QuoteChildCountByChildType(oQuoteID, eType);
            }
        }

        /// <summary>
        /// The Guid overload of QuoteExists; it shares the "QuoteExists" literal with the string
        /// overload below.
        /// </summary>
        public override bool QuoteExists(Guid quoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteExists"))
            {
                return m_oRemoteDataAccessSQL.QuoteExists(quoteID);
            }
        }

        public override bool QuoteExists(string QuoteNumber)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteExists"))
            {
                return m_oRemoteDataAccessSQL.QuoteExists(QuoteNumber);
            }
        }

        /// <summary>
        /// Archive lookup by Guid, passed through. Whether it relates to QuoteExists is decided by
        /// the inner code.
        /// </summary>
        public override bool QuoteExistsInArchive(Guid quoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteExistsInArchive"))
            {
                return m_oRemoteDataAccessSQL.QuoteExistsInArchive(quoteID);
            }
        }

        public override bool QuoteHasMissingData(Guid QuoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteHasMissingData"))
            {
                return m_oRemoteDataAccessSQL.QuoteHasMissingData(QuoteID);
            }
        }

        /// <summary>
        /// Although its name reads like a query, this override is void, so no answer comes back
        /// through it.
        /// </summary>
        public override void QuoteHasNoManufacturerLines(Guid gQuoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteHasNoManufacturerLines"))
            {
                m_oRemoteDataAccessSQL.QuoteHasNoManufacturerLines(gQuoteID);
            }
        }

        public override bool QuoteIntegrationIDExists(string IntegrationID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteIntegrationIDExists"))
            {
                return m_oRemoteDataAccessSQL.QuoteIntegrationIDExists(IntegrationID);
            }
        }

        public override bool QuoteLineNumberExists(Guid quoteID, int lineNumber)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteLineNumberExists"))
            {
                return m_oRemoteDataAccessSQL.QuoteLineNumberExists(quoteID, lineNumber);
            }
        }

        /// <summary>
        /// Returns the inner LockReason value unchanged; this layer does not map or interpret it.
        /// </summary>
        public override LockReason QuoteLocked(Guid QuoteID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteLocked"))
            {
                return m_oRemoteDataAccessSQL.QuoteLocked(QuoteID);
            }
        }

        public override bool QuoteTaskHasAppointments(int taskID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "QuoteTaskHasAppointments"))
            {
                return m_oRemoteDataAccessSQL.QuoteTaskHasAppointments(taskID);
            }
        }

        /// <summary>
        /// The QuoteIDs list is passed as the same reference. An empty or null list reaches the
        /// inner call as is, and the bool it returns comes straight back.
        /// </summary>
        public override bool ReleaseDelayedReleaseScreenLinesForQuotes(List<Guid> QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid userID, string ShippingInstructions)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ReleaseDelayedReleaseScreenLinesForQuotes"))
            {
                return m_oRemoteDataAccessSQL.ReleaseDelayedReleaseScreenLinesForQuotes(QuoteIDs, MarkAsReadyForRelease, ShipDate, userID, ShippingInstructions);
            }
        }

        /// <summary>
        /// The Lock object is forwarded without a null check.
        /// </summary>
        public override bool RemoveLock(ZALDETIA.IDataAccess.Lock oLock)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "RemoveLock"))
            {
                return m_oRemoteDataAccessSQL.RemoveLock(oLock);
            }
        }

        public override void RemoveQuoteVerificationHold(Guid QuoteID, Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "RemoveQuoteVerificationHold"))
            {
                m_oRemoteDataAccessSQL.RemoveQuoteVerificationHold(QuoteID, userID);
            }
        }

        public override void ResetClientShippingDefault(Guid ClientID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ResetClientShippingDefault"))
            {
                m_oRemoteDataAccessSQL.ResetClientShippingDefault(ClientID);
            }
        }

        /// <summary>
        /// ThreadID is a nullable int passed through as is, so null reaches the inner call. The
        /// database-name list is passed by reference, so any entries the inner call adds are
        /// visible to the caller.
        /// </summary>
        public override bool RestoreQuoteFromArchive(string QuoteNumber, int? ThreadID, List<string> DatabasesWithStoredProcedureAlreadyGenerated)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "RestoreQuoteFromArchive"))
            {
                return m_oRemoteDataAccessSQL.RestoreQuoteFromArchive(QuoteNumber, ThreadID, DatabasesWithStoredProcedureAlreadyGenerated);
            }
        }

        /// <summary>
        /// Method name spelling is kept as it stands, because the override has to match its base
        /// member.
        /// </summary>
        public override List<string> RetreiveSupportFileList(Guid userID)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "RetreiveSupportFileList"))
            {
                return m_oRemoteDataAccessSQL.RetreiveSupportFileList(userID);
            }
        }

        public override void SaveAllLimitedActionInformation(LimitedActionsList lal)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveAllLimitedActionInformation"))
            {
                m_oRemoteDataAccessSQL.SaveAllLimitedActionInformation(lal);
            }
        }

        /// <summary>
        /// Returns the inner string result, with UserContext forwarded unchanged.
        /// </summary>
        public override string SaveAppointment(AppointmentObject oAppointment, int UserContext)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveAppointment"))
            {
                return m_oRemoteDataAccessSQL.SaveAppointment(oAppointment, UserContext);
            }
        }

        /// <summary>
        /// The DataTable is passed by reference, so any change the inner call makes to its rows or
        /// row states is visible to the caller afterwards.
        /// </summary>
        public override void SaveAppointmentCancellationReasons(DataTable reasons)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveAppointmentCancellationReasons"))
            {
                m_oRemoteDataAccessSQL.SaveAppointmentCancellationReasons(reasons);
            }
        }

        public override void SaveAttributeSignOffDisclaimer(string signOffDisclaimer)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveAttributeSignOffDisclaimer"))
            {
                m_oRemoteDataAccessSQL.SaveAttributeSignOffDisclaimer(signOffDisclaimer);
            }
        }

        public override void SaveAutoProcessFlag(int ProcessFlag)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveAutoProcessFlag"))
            {
                m_oRemoteDataAccessSQL.SaveAutoProcessFlag(ProcessFlag);
            }
        }

        /// <summary>
        /// Both Guid lists go through as the same references. The wrapper does not de-duplicate or
        /// check for empty lists.
        /// </summary>
        public override void SaveBrandsToClientsAndClientGroupings(int brandID, int hierarchyID, List<Guid> clientIDs, List<Guid> clientGroupingIDs)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveBrandsToClientsAndClientGroupings"))
            {
                m_oRemoteDataAccessSQL.SaveBrandsToClientsAndClientGroupings(brandID, hierarchyID, clientIDs, clientGroupingIDs);
            }
        }

        /// <summary>
        /// The int result and all four arguments are passed through; UserName is not checked
        /// against the inner object's UserID.
        /// </summary>
        public override int SaveBrandVersionFilterRule(VersionFilterRule oRule, VersionFilterRuleForAdmin oAdminRule, int BrandID, string UserName)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveBrandVersionFilterRule"))
            {
                return m_oRemoteDataAccessSQL.SaveBrandVersionFilterRule(oRule, oAdminRule, BrandID, UserName);
            }
        }

        public override void SaveBusinessSegment(BusinessSegment businessSegment)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveBusinessSegment"))
            {
                m_oRemoteDataAccessSQL.SaveBusinessSegment(businessSegment);
            }
        }

        public override int SaveCenterpointView(CenterpointViewDB view)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCenterpointView"))
            {
                return m_oRemoteDataAccessSQL.SaveCenterpointView(view);
            }
        }

        /// <summary>
        /// RuleOrder is an out value set only by the inner call, like the lock methods above. The
        /// returned int is also the inner result.
        /// </summary>
        public override int SaveCentralizedProductFilterRule(CentralizedProductFiltering.CentralizedProductFilterRule oRule, CentralizedProductFiltering.CentralizedProductFilterRuleForAdmin oAdminRule, int BrandID, out int RuleOrder)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveCentralizedProductFilterRule"))
            {
                return m_oRemoteDataAccessSQL.SaveCentralizedProductFilterRule(oRule, oAdminRule, BrandID, out RuleOrder);
            }
        }

        /// <summary>
        /// Here userId is a separate parameter from the UserID used for the scope, the same split
        /// as in LoadResourceGroups.
        /// </summary>
        public override void SaveClient(ClientData updateClients, Guid userId)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClient"))
            {
                m_oRemoteDataAccessSQL.SaveClient(updateClients, userId);
            }
        }

        public override void SaveClientAddrToShipMethods(Guid ShipID, NameGUIDList alData)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientAddrToShipMethods"))
            {
                m_oRemoteDataAccessSQL.SaveClientAddrToShipMethods(ShipID, alData);
            }
        }

        /// <summary>
        /// This is the last pass-through in this part of the class and has the same using-scope
        /// shape as every other override here.
        /// </summary>
        public override void SaveClientDisclaimer(ClientDisclaimer disclaimer)
        {
            using (var logMethod = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveClientDisclaimer"))
            {
                m_oRemoteDataAccessSQL.SaveClientDisclaimer(disclaimer);
            }
        }
    }
}
