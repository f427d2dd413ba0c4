// Completion delegates and event arguments of the sQuote web-service proxy's asynchronous calls, in the form the
// proxy generator gives them, and the SOAP header class that carries the session ID (the proxy's generated
// reference file that held them is missing).
namespace ZALDETIA.RemoteDataAccess.sQuote {
    using System;
    using System.ComponentModel;

    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="http://tempuri.org/", IsNullable=false)]
    public partial class ZALDETIASoapHeader : System.Web.Services.Protocols.SoapHeader {
        /// <summary>
        /// Serialized as a child element of this header's block in the SOAP envelope. XmlSerializer
        /// leaves out a null string, so an unset SessionID sends the header with no SessionID
        /// element rather than an empty one. As a SoapHeader subclass the object also carries that
        /// base's MustUnderstand and Actor settings, which govern how the receiving side must treat
        /// the header.
        /// </summary>
        public string SessionID;
    }

    // The service's base of ClientContact, as the proxy generator copies it (no members cross the wire).
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public abstract partial class WELLERIAWebServicesCommonBinarySerialization {
    }

    // The service's discount code, as the proxy generator copies it.
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class DiscountCode : WELLERIABinarySerialization {
        /// <summary>
        /// Public auto-properties with both accessors, which XmlSerializer needs before it will
        /// read and write a property; each one becomes an element named after it. When the ID
        /// element is absent, the Guid stays at Guid.Empty.
        /// </summary>
        public System.Guid ID { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Empty and null differ on the wire: a null string is omitted, while an empty one is
        /// written as an empty element and read back as an empty string.
        /// </summary>
        public string Description { get; set; }
        /// <summary>
        /// Written as xsd:double text in invariant form, so 12.5 travels as 12.5 whatever the local
        /// culture. Nothing in this type says whether twelve and a half percent is held as 12.5 or
        /// as 0.125, so keep the meaning callers already use.
        /// </summary>
        public double Percent { get; set; }
        /// <summary>
        /// A missing element leaves BrandID at 0, which cannot be told apart from a 0 that was
        /// actually sent.
        /// </summary>
        public int BrandID { get; set; }
    }

    /// <summary>
    /// Each ...CompletedEventHandler here types one completion event of the proxy. Handlers
    /// declared with the plain AsyncCompletedEventArgs, like this one, give subscribers only Error,
    /// Cancelled and UserState, so a call counts as succeeded when Error is null and Cancelled is
    /// false. Types that share one signature stay distinct: an instance of one cannot be stored in
    /// a variable of another, though the same method converts to any of them.
    /// </summary>
    public delegate void AddContactCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void AddOrSaveProjectCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void AddPKTestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// This handler, and each one paired with its own ...CompletedEventArgs class below, takes that
    /// subclass as e. A method whose second parameter is AsyncCompletedEventArgs can still be
    /// attached, because C# method-group conversion allows a less derived parameter type.
    /// </summary>
    public delegate void AddPKTestGroupCompletedEventHandler(object sender, AddPKTestGroupCompletedEventArgs e);
    /// <summary>
    /// The constructor passes only exception, cancelled and userState to AsyncCompletedEventArgs,
    /// so an instance exposes that base class's Error, Cancelled and UserState and adds no members.
    /// Since this internal constructor is the only one, code in another assembly without access to
    /// this one's internals can receive these args but can neither create them nor derive from the
    /// class.
    /// </summary>
    public class AddPKTestGroupCompletedEventArgs : AsyncCompletedEventArgs { internal AddPKTestGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void AddToImportQueueCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Worked case for any handler in this list. Take a call started with userState = tag that
    /// fails: it ends with e.Error holding the exception, e.Cancelled false and e.UserState == tag.
    /// A call reported as cancelled ends with e.Cancelled true.
    /// </summary>
    public delegate void AddToRestoreQuoteQueueCompletedEventHandler(object sender, AddToRestoreQuoteQueueCompletedEventArgs e);
    /// <summary>
    /// Each subclass is a type of its own. AddToRestoreQuoteQueueCompletedEventArgs and
    /// AddPKTestGroupCompletedEventArgs hold the same three values, yet neither converts to the
    /// other, and code that tests e with 'is' must name the exact class.
    /// </summary>
    public class AddToRestoreQuoteQueueCompletedEventArgs : AsyncCompletedEventArgs { internal AddToRestoreQuoteQueueCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void CheckProcessQueueCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void ClientQuotesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// CompressedQuoteBook3 gets its own args class, while the neighbouring
    /// CompressedQuoteCertify3, CompressedQuoteLeadTime2 and CompressedQuoteOrder3 handlers take
    /// the plain base. The numeric suffixes belong to the names, and each is an independent type.
    /// </summary>
    public delegate void CompressedQuoteBook3CompletedEventHandler(object sender, CompressedQuoteBook3CompletedEventArgs e);
    /// <summary>
    /// Code in another assembly cannot build an instance to drive a handler typed on this class
    /// directly. Writing the handler's logic against AsyncCompletedEventArgs lets such code pass a
    /// base instance instead.
    /// </summary>
    public class CompressedQuoteBook3CompletedEventArgs : AsyncCompletedEventArgs { internal CompressedQuoteBook3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void CompressedQuoteCertify3CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void CompressedQuoteLeadTime2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void CompressedQuoteOrder3CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeleteClientDisclaimerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeleteContactCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeleteFavoriteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeleteMessageCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeletePKTestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DeletePKTestGroupCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DoAdvanceSearchCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// DoAdvanceSearch, DoAdvanceSearchBinary, DoAdvanceSearchBinary2 and DoAdvanceSearchWithParams
    /// are four separate handler types on the plain base. One method can serve all four, but each
    /// event needs its own subscription.
    /// </summary>
    public delegate void DoAdvanceSearchBinaryCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DoAdvanceSearchBinary2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DoAdvanceSearchWithParamsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void DuplicatePONumberCompletedEventHandler(object sender, DuplicatePONumberCompletedEventArgs e);
    /// <summary>
    /// DuplicatePONumber and DuplicatePONumberWithOrder each get a separate args class. A handler
    /// written against one of these classes cannot be attached to the other event, while one
    /// written against AsyncCompletedEventArgs fits both.
    /// </summary>
    public class DuplicatePONumberCompletedEventArgs : AsyncCompletedEventArgs { internal DuplicatePONumberCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void DuplicatePONumberWithOrderCompletedEventHandler(object sender, DuplicatePONumberWithOrderCompletedEventArgs e);
    public class DuplicatePONumberWithOrderCompletedEventArgs : AsyncCompletedEventArgs { internal DuplicatePONumberWithOrderCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// FindProductBuilderSKURecords and FindQuoteByDesignName own args classes, while
    /// FindQuoteForWarrantyInfo takes the plain base. Code that moves from one of these finds to
    /// another must change the handler's parameter type to match.
    /// </summary>
    public delegate void FindProductBuilderSKURecordsCompletedEventHandler(object sender, FindProductBuilderSKURecordsCompletedEventArgs e);
    public class FindProductBuilderSKURecordsCompletedEventArgs : AsyncCompletedEventArgs { internal FindProductBuilderSKURecordsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void FindQuoteByDesignNameCompletedEventHandler(object sender, FindQuoteByDesignNameCompletedEventArgs e);
    public class FindQuoteByDesignNameCompletedEventArgs : AsyncCompletedEventArgs { internal FindQuoteByDesignNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void FindQuoteForWarrantyInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllABTestsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetAllClients through GetAllClients8 are eight handler types with identical signatures on
    /// the plain base. An instance of one cannot be turned into another by a cast, only by creating
    /// a new delegate over the same target, e.g. new GetAllClients2CompletedEventHandler(h.Invoke).
    /// </summary>
    public delegate void GetAllClientsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients3CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients4CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients5CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients6CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients7CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllClients8CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Subscribers here receive the subclass, but reading e.Error, e.Cancelled and e.UserState
    /// needs no cast, because they are inherited unchanged.
    /// </summary>
    public delegate void GetAllCompressedMessagesForUserCompletedEventHandler(object sender, GetAllCompressedMessagesForUserCompletedEventArgs e);
    public class GetAllCompressedMessagesForUserCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllCompressedMessagesForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetAllLinesForWarrantyInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllMessagesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllMessagesForUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Handlers are attached with += on the matching event. A multicast delegate runs its targets
    /// in order and stops at the first exception, so one throwing subscriber keeps later
    /// subscribers of the same completion from running.
    /// </summary>
    public delegate void GetAllOtherReorderLinesForLineItemMasterCompletedEventHandler(object sender, GetAllOtherReorderLinesForLineItemMasterCompletedEventArgs e);
    public class GetAllOtherReorderLinesForLineItemMasterCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllOtherReorderLinesForLineItemMasterCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetAllPKTestGroupsCompletedEventHandler(object sender, GetAllPKTestGroupsCompletedEventArgs e);
    public class GetAllPKTestGroupsCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllPKTestGroupsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetAllPKTests and GetAllPKTestsLimitedInfo take the plain base, whereas GetAllPKTestGroups
    /// just above owns an args class. The PK test and PK test group handler types cannot stand in
    /// for one another.
    /// </summary>
    public delegate void GetAllPKTestsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllPKTestsLimitedInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllPOLineItemStatusIDsForQuoteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllRelatedQuoteIDsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetAllUserFavoritesCompletedEventHandler(object sender, GetAllUserFavoritesCompletedEventArgs e);
    public class GetAllUserFavoritesCompletedEventArgs : AsyncCompletedEventArgs { internal GetAllUserFavoritesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetApplicationVersionCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The handler returns void, so nothing a subscriber computes flows back to the proxy. A
    /// subscriber has to keep its own results, for example in a field or in the object it passed as
    /// UserState.
    /// </summary>
    public delegate void GetArchivedQuoteNumberCompletedEventHandler(object sender, GetArchivedQuoteNumberCompletedEventArgs e);
    public class GetArchivedQuoteNumberCompletedEventArgs : AsyncCompletedEventArgs { internal GetArchivedQuoteNumberCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetBaseCampDealerIntegrationStrayInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetChildClientsCompletedEventHandler(object sender, GetChildClientsCompletedEventArgs e);
    public class GetChildClientsCompletedEventArgs : AsyncCompletedEventArgs { internal GetChildClientsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetClientGroupsIntegrationCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetClientIDFromPKGroup and GetClientIDsForIntegrationID own args classes, while
    /// GetClientGroupsIntegration just before them takes the plain base.
    /// </summary>
    public delegate void GetClientIDFromPKGroupCompletedEventHandler(object sender, GetClientIDFromPKGroupCompletedEventArgs e);
    public class GetClientIDFromPKGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientIDFromPKGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// A failed call does not throw into the subscriber. The exception only sits in e.Error, so a
    /// handler that skips that check treats a failure the same as a success.
    /// </summary>
    public delegate void GetClientIDsForIntegrationIDCompletedEventHandler(object sender, GetClientIDsForIntegrationIDCompletedEventArgs e);
    public class GetClientIDsForIntegrationIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientIDsForIntegrationIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetClientSearchResultsCompletedEventHandler(object sender, GetClientSearchResultsCompletedEventArgs e);
    public class GetClientSearchResultsCompletedEventArgs : AsyncCompletedEventArgs { internal GetClientSearchResultsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetCompressedIntegrationQuotePackage and GetCompressedQuotePackage each get their own args
    /// class. Despite the similar names, both are independent of the
    /// InitializeIntegrationQuotePackage args further down.
    /// </summary>
    public delegate void GetCompressedIntegrationQuotePackageCompletedEventHandler(object sender, GetCompressedIntegrationQuotePackageCompletedEventArgs e);
    public class GetCompressedIntegrationQuotePackageCompletedEventArgs : AsyncCompletedEventArgs { internal GetCompressedIntegrationQuotePackageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCompressedQuotePackageCompletedEventHandler(object sender, GetCompressedQuotePackageCompletedEventArgs e);
    public class GetCompressedQuotePackageCompletedEventArgs : AsyncCompletedEventArgs { internal GetCompressedQuotePackageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetContactCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetContactLastUpdated owns an args class, but GetContact on the line above uses the plain
    /// base, so one handler shared by both events has to be written against the base class.
    /// </summary>
    public delegate void GetContactLastUpdatedCompletedEventHandler(object sender, GetContactLastUpdatedCompletedEventArgs e);
    public class GetContactLastUpdatedCompletedEventArgs : AsyncCompletedEventArgs { internal GetContactLastUpdatedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetCurrentPKVersionForBrandsCompletedEventHandler(object sender, GetCurrentPKVersionForBrandsCompletedEventArgs e);
    public class GetCurrentPKVersionForBrandsCompletedEventArgs : AsyncCompletedEventArgs { internal GetCurrentPKVersionForBrandsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// OnGetDXFForLineItemOperationCompleted below builds a plain AsyncCompletedEventArgs for this
    /// completion, which matches this delegate's e parameter.
    /// </summary>
    public delegate void GetDXFForLineItemCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetDealerVendorPODataCompletedEventHandler(object sender, GetDealerVendorPODataCompletedEventArgs e);
    public class GetDealerVendorPODataCompletedEventArgs : AsyncCompletedEventArgs { internal GetDealerVendorPODataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetDeferredConversionDataCompletedEventHandler(object sender, GetDeferredConversionDataCompletedEventArgs e);
    public class GetDeferredConversionDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetDeferredConversionDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetDisclaimersForClientCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The two fax queue reads, GetFaxQueueDataWithoutFaxData and GetFaxQueueForDisplay, each own
    /// an args class. So do PreChunkFaxQueueData and SaveFaxQueueData further down.
    /// </summary>
    public delegate void GetFaxQueueDataWithoutFaxDataCompletedEventHandler(object sender, GetFaxQueueDataWithoutFaxDataCompletedEventArgs e);
    public class GetFaxQueueDataWithoutFaxDataCompletedEventArgs : AsyncCompletedEventArgs { internal GetFaxQueueDataWithoutFaxDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetFaxQueueForDisplayCompletedEventHandler(object sender, GetFaxQueueForDisplayCompletedEventArgs e);
    public class GetFaxQueueForDisplayCompletedEventArgs : AsyncCompletedEventArgs { internal GetFaxQueueForDisplayCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// These types live in the sQuote namespace. A type of the same name declared for another
    /// service proxy in another namespace is a different type and cannot be used in place of this
    /// one.
    /// </summary>
    public delegate void GetInfoForQuoteWithNoChangedLinesCompletedEventHandler(object sender, GetInfoForQuoteWithNoChangedLinesCompletedEventArgs e);
    public class GetInfoForQuoteWithNoChangedLinesCompletedEventArgs : AsyncCompletedEventArgs { internal GetInfoForQuoteWithNoChangedLinesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetLineItemHistoryLineNumbersCompletedEventHandler(object sender, GetLineItemHistoryLineNumbersCompletedEventArgs e);
    public class GetLineItemHistoryLineNumbersCompletedEventArgs : AsyncCompletedEventArgs { internal GetLineItemHistoryLineNumbersCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetLockUserNameAndTimeCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetMessageCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetNextChildQuoteNumberCompletedEventHandler(object sender, GetNextChildQuoteNumberCompletedEventArgs e);
    public class GetNextChildQuoteNumberCompletedEventArgs : AsyncCompletedEventArgs { internal GetNextChildQuoteNumberCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetNextChildQuoteNumber and GetNextQuotenumber are separate types whose names differ in the
    /// casing of 'number'. C# names are case-sensitive, so code must spell each one exactly as
    /// declared.
    /// </summary>
    public delegate void GetNextQuotenumberCompletedEventHandler(object sender, GetNextQuotenumberCompletedEventArgs e);
    public class GetNextQuotenumberCompletedEventArgs : AsyncCompletedEventArgs { internal GetNextQuotenumberCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetNomenclatureTestResultDataCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetPKTestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetPKTestByNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetPKTestGroupCompletedEventHandler(object sender, GetPKTestGroupCompletedEventArgs e);
    public class GetPKTestGroupCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKTestGroupCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetPKTestGroupByNameCompletedEventHandler(object sender, GetPKTestGroupByNameCompletedEventArgs e);
    public class GetPKTestGroupByNameCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKTestGroupByNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// AsyncCompletedEventArgs derives from EventArgs, so a general method of shape (object,
    /// EventArgs) can also be converted to this delegate type.
    /// </summary>
    public delegate void GetPKTypeCompletedEventHandler(object sender, GetPKTypeCompletedEventArgs e);
    public class GetPKTypeCompletedEventArgs : AsyncCompletedEventArgs { internal GetPKTypeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetPOOrderDateCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetParentClientsCompletedEventHandler(object sender, GetParentClientsCompletedEventArgs e);
    public class GetParentClientsCompletedEventArgs : AsyncCompletedEventArgs { internal GetParentClientsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetPreparedByUsernameCompletedEventHandler(object sender, GetPreparedByUsernameCompletedEventArgs e);
    public class GetPreparedByUsernameCompletedEventArgs : AsyncCompletedEventArgs { internal GetPreparedByUsernameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetProjectID, GetProjectIDVersioned, GetProjectLastServerUpdateAndHashcode and
    /// GetProjectName each own an args class, and none of the four derives from another.
    /// </summary>
    public delegate void GetProjectIDCompletedEventHandler(object sender, GetProjectIDCompletedEventArgs e);
    public class GetProjectIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetProjectIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetProjectIDVersionedCompletedEventHandler(object sender, GetProjectIDVersionedCompletedEventArgs e);
    public class GetProjectIDVersionedCompletedEventArgs : AsyncCompletedEventArgs { internal GetProjectIDVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Error, Cancelled and UserState have no setters, so a subscriber cannot change what later
    /// subscribers of the same completion read.
    /// </summary>
    public delegate void GetProjectLastServerUpdateAndHashcodeCompletedEventHandler(object sender, GetProjectLastServerUpdateAndHashcodeCompletedEventArgs e);
    public class GetProjectLastServerUpdateAndHashcodeCompletedEventArgs : AsyncCompletedEventArgs { internal GetProjectLastServerUpdateAndHashcodeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetProjectLockCompletedEventHandler(object sender, GetProjectLockCompletedEventArgs e);
    public class GetProjectLockCompletedEventArgs : AsyncCompletedEventArgs { internal GetProjectLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetProjectNameCompletedEventHandler(object sender, GetProjectNameCompletedEventArgs e);
    public class GetProjectNameCompletedEventArgs : AsyncCompletedEventArgs { internal GetProjectNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuoteLastUpdatedCompletedEventHandler(object sender, GetQuoteLastUpdatedCompletedEventArgs e);
    public class GetQuoteLastUpdatedCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteLastUpdatedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetProjectLock, GetQuoteLock and GetQuoteUnLock each have their own args class, while
    /// IsQuoteLocked and UnlockQuote further down take the plain base. UnlockProject again has its
    /// own class.
    /// </summary>
    public delegate void GetQuoteLockCompletedEventHandler(object sender, GetQuoteLockCompletedEventArgs e);
    public class GetQuoteLockCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// Quote notes, payments to refund and quote status each own an args class, and so do
    /// SaveQuoteNotes, SaveQuotePayment and SetQuoteStatus below. Each get and its matching save
    /// are still separate types.
    /// </summary>
    public delegate void GetQuoteNotesForQuotesCompletedEventHandler(object sender, GetQuoteNotesForQuotesCompletedEventArgs e);
    public class GetQuoteNotesForQuotesCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteNotesForQuotesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuotePaymentsToRefundCompletedEventHandler(object sender, GetQuotePaymentsToRefundCompletedEventArgs e);
    public class GetQuotePaymentsToRefundCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuotePaymentsToRefundCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuoteStatusCompletedEventHandler(object sender, GetQuoteStatusCompletedEventArgs e);
    public class GetQuoteStatusCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuoteUnLockCompletedEventHandler(object sender, GetQuoteUnLockCompletedEventArgs e);
    public class GetQuoteUnLockCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuoteUnLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuotesForUserByDealerFlagCompletedEventHandler(object sender, GetQuotesForUserByDealerFlagCompletedEventArgs e);
    public class GetQuotesForUserByDealerFlagCompletedEventArgs : AsyncCompletedEventArgs { internal GetQuotesForUserByDealerFlagCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetQuotesNotIntegratedForClientCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetQuotesNotIntegratedForClientInclCertifiedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetQuotesNotIntegratedForUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// The four GetQuotesNotIntegrated handlers, for client and for user, each with and without
    /// InclCertified, all take the plain base and share one signature.
    /// </summary>
    public delegate void GetQuotesNotIntegratedForUserInclCertifiedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetResourceSchedulingSearchResultInfoForQuoteCompletedEventHandler(object sender, GetResourceSchedulingSearchResultInfoForQuoteCompletedEventArgs e);
    public class GetResourceSchedulingSearchResultInfoForQuoteCompletedEventArgs : AsyncCompletedEventArgs { internal GetResourceSchedulingSearchResultInfoForQuoteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetServerPKInfoCompletedEventHandler(object sender, GetServerPKInfoCompletedEventArgs e);
    public class GetServerPKInfoCompletedEventArgs : AsyncCompletedEventArgs { internal GetServerPKInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetTemplateByID and GetTemplateByQuoteID are two separate pairs, and SaveTemplate below is a
    /// third. A handler meant for both reads must take AsyncCompletedEventArgs.
    /// </summary>
    public delegate void GetTemplateByIDCompletedEventHandler(object sender, GetTemplateByIDCompletedEventArgs e);
    public class GetTemplateByIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetTemplateByIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetTemplateByQuoteIDCompletedEventHandler(object sender, GetTemplateByQuoteIDCompletedEventArgs e);
    public class GetTemplateByQuoteIDCompletedEventArgs : AsyncCompletedEventArgs { internal GetTemplateByQuoteIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// GetTouchTimeComponentRelationships, GetTouchTimeProblemRelationships and
    /// GetTouchTimeServiceRelationships each own an args class. The three classes have identical
    /// contents, but none is a subtype of another.
    /// </summary>
    public delegate void GetTouchTimeComponentRelationshipsCompletedEventHandler(object sender, GetTouchTimeComponentRelationshipsCompletedEventArgs e);
    public class GetTouchTimeComponentRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeComponentRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetTouchTimeProblemRelationshipsCompletedEventHandler(object sender, GetTouchTimeProblemRelationshipsCompletedEventArgs e);
    public class GetTouchTimeProblemRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeProblemRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetTouchTimeServiceRelationshipsCompletedEventHandler(object sender, GetTouchTimeServiceRelationshipsCompletedEventArgs e);
    public class GetTouchTimeServiceRelationshipsCompletedEventArgs : AsyncCompletedEventArgs { internal GetTouchTimeServiceRelationshipsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void GetUpdatePKResultsForQuoteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserFavoriteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserFavoriteCountCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// UserState is whatever object the caller passed when starting the call, null included. The
    /// same object comes back, so a mutable object passed there may have changed by the time the
    /// handler reads it.
    /// </summary>
    public delegate void GetUserNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserSyncFavoritesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUserVersionedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void GetUsersAssociatedWithCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// GetUsersToClients owns an args class, unlike the other GetUser... handlers around it, which
    /// all take the plain base.
    /// </summary>
    public delegate void GetUsersToClientsCompletedEventHandler(object sender, GetUsersToClientsCompletedEventArgs e);
    public class GetUsersToClientsCompletedEventArgs : AsyncCompletedEventArgs { internal GetUsersToClientsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void ImportLineItemCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void ImportQuoteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InitializeAllMessagesForUserCompletedEventHandler(object sender, InitializeAllMessagesForUserCompletedEventArgs e);
    public class InitializeAllMessagesForUserCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeAllMessagesForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// InitializeIntegrationQuotePackage and InitializeIntegrationQuotePackage2 are separate pairs.
    /// The 2 suffix brings a new handler type and a new args class derived straight from
    /// AsyncCompletedEventArgs, not from the first class.
    /// </summary>
    public delegate void InitializeIntegrationQuotePackageCompletedEventHandler(object sender, InitializeIntegrationQuotePackageCompletedEventArgs e);
    public class InitializeIntegrationQuotePackageCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeIntegrationQuotePackageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeIntegrationQuotePackage2CompletedEventHandler(object sender, InitializeIntegrationQuotePackage2CompletedEventArgs e);
    public class InitializeIntegrationQuotePackage2CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeIntegrationQuotePackage2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// InitializeLineItemMasterHashCodes owns an args class, while
    /// InitializeLineitemMasterPackage3, written with a lower-case 'item', takes the plain base.
    /// </summary>
    public delegate void InitializeLineItemMasterHashCodesCompletedEventHandler(object sender, InitializeLineItemMasterHashCodesCompletedEventArgs e);
    public class InitializeLineItemMasterHashCodesCompletedEventArgs : AsyncCompletedEventArgs { internal InitializeLineItemMasterHashCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeLineitemMasterPackage3CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// InitializeQuotePackage6, 8 and 9 each own an args class, all derived straight from
    /// AsyncCompletedEventArgs, so none of them can stand in for another.
    /// </summary>
    public delegate void InitializeQuotePackage6CompletedEventHandler(object sender, InitializeQuotePackage6CompletedEventArgs e);
    public class InitializeQuotePackage6CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeQuotePackage6CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeQuotePackage8CompletedEventHandler(object sender, InitializeQuotePackage8CompletedEventArgs e);
    public class InitializeQuotePackage8CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeQuotePackage8CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeQuotePackage9CompletedEventHandler(object sender, InitializeQuotePackage9CompletedEventArgs e);
    public class InitializeQuotePackage9CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeQuotePackage9CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeQuotePackageKeepLock2CompletedEventHandler(object sender, InitializeQuotePackageKeepLock2CompletedEventArgs e);
    public class InitializeQuotePackageKeepLock2CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeQuotePackageKeepLock2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InitializeQuotePackageKeepLock3CompletedEventHandler(object sender, InitializeQuotePackageKeepLock3CompletedEventArgs e);
    public class InitializeQuotePackageKeepLock3CompletedEventArgs : AsyncCompletedEventArgs { internal InitializeQuotePackageKeepLock3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// InitializeQuotePackageKeepLockVersioned and InitializeQuotePackageVersioned take the plain
    /// base, unlike KeepLock2 and KeepLock3 just above, which own args classes.
    /// </summary>
    public delegate void InitializeQuotePackageKeepLockVersionedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InitializeQuotePackageVersionedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// InitializeUnitConfigurationHashCodes and InitializeUnitDrawingHashCodes take the plain base,
    /// unlike InitializeLineItemMasterHashCodes above, which owns an args class.
    /// </summary>
    public delegate void InitializeUnitConfigurationHashCodesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InitializeUnitDrawingHashCodesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void InsertCompressedMessagesNQuotesCompletedEventHandler(object sender, InsertCompressedMessagesNQuotesCompletedEventArgs e);
    public class InsertCompressedMessagesNQuotesCompletedEventArgs : AsyncCompletedEventArgs { internal InsertCompressedMessagesNQuotesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void InsertCompressedMessagesNQuotes2CompletedEventHandler(object sender, InsertCompressedMessagesNQuotes2CompletedEventArgs e);
    public class InsertCompressedMessagesNQuotes2CompletedEventArgs : AsyncCompletedEventArgs { internal InsertCompressedMessagesNQuotes2CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// InsertCompressedMessagesNQuotes, its 2 and its 3 form three handler/args pairs. A subscriber
    /// written for the 2 args cannot be attached to the 3 event, since neither class derives from
    /// the other.
    /// </summary>
    public delegate void InsertCompressedMessagesNQuotes3CompletedEventHandler(object sender, InsertCompressedMessagesNQuotes3CompletedEventArgs e);
    public class InsertCompressedMessagesNQuotes3CompletedEventArgs : AsyncCompletedEventArgs { internal InsertCompressedMessagesNQuotes3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// IsAlive, IsClientOnCreditHold, IsFavoriteNameUnique and IsQuoteLocked take the plain base,
    /// so their subscribers see a completed call only through Error, Cancelled and UserState.
    /// </summary>
    public delegate void IsAliveCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void IsClientOnCreditHoldCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void IsFavoriteNameUniqueCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void IsQuoteLockedCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// LoadEDIString, LoadLineItemHistory, LoadLineItemMasterHistory, LoadQuoteHistory and
    /// LoadWorkflowInfo own args classes. LoadProject, LoadProjectQuestionsConfig and
    /// LoadTouchQuoteForWindowsQuotesToDownload take the plain base.
    /// </summary>
    public delegate void LoadEDIStringCompletedEventHandler(object sender, LoadEDIStringCompletedEventArgs e);
    public class LoadEDIStringCompletedEventArgs : AsyncCompletedEventArgs { internal LoadEDIStringCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void LoadLineItemHistoryCompletedEventHandler(object sender, LoadLineItemHistoryCompletedEventArgs e);
    public class LoadLineItemHistoryCompletedEventArgs : AsyncCompletedEventArgs { internal LoadLineItemHistoryCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void LoadLineItemMasterHistoryCompletedEventHandler(object sender, LoadLineItemMasterHistoryCompletedEventArgs e);
    public class LoadLineItemMasterHistoryCompletedEventArgs : AsyncCompletedEventArgs { internal LoadLineItemMasterHistoryCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void LoadProjectCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void LoadProjectQuestionsConfigCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void LoadQuoteHistoryCompletedEventHandler(object sender, LoadQuoteHistoryCompletedEventArgs e);
    public class LoadQuoteHistoryCompletedEventArgs : AsyncCompletedEventArgs { internal LoadQuoteHistoryCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void LoadTouchQuoteForWindowsQuotesToDownloadCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void LoadWorkflowInfoCompletedEventHandler(object sender, LoadWorkflowInfoCompletedEventArgs e);
    public class LoadWorkflowInfoCompletedEventArgs : AsyncCompletedEventArgs { internal LoadWorkflowInfoCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void ModifyUpdatePKResultsCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void MovePKTestCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// OnObtainStockUnitUnitConfigurationOperationCompleted below builds the plain
    /// AsyncCompletedEventArgs this delegate takes, in the same way as the DXF pair.
    /// </summary>
    public delegate void ObtainStockUnitUnitConfigurationCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void PKGroupExistsCompletedEventHandler(object sender, PKGroupExistsCompletedEventArgs e);
    public class PKGroupExistsCompletedEventArgs : AsyncCompletedEventArgs { internal PKGroupExistsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// PKGroupExists, PKGroupExistsByName, PKTestExists and PKTestExistsByName each own an args
    /// class. As declared, those classes add no property beyond the three inherited ones.
    /// </summary>
    public delegate void PKGroupExistsByNameCompletedEventHandler(object sender, PKGroupExistsByNameCompletedEventArgs e);
    public class PKGroupExistsByNameCompletedEventArgs : AsyncCompletedEventArgs { internal PKGroupExistsByNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void PKTestExistsCompletedEventHandler(object sender, PKTestExistsCompletedEventArgs e);
    public class PKTestExistsCompletedEventArgs : AsyncCompletedEventArgs { internal PKTestExistsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void PKTestExistsByNameCompletedEventHandler(object sender, PKTestExistsByNameCompletedEventArgs e);
    public class PKTestExistsByNameCompletedEventArgs : AsyncCompletedEventArgs { internal PKTestExistsByNameCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void PerformContactSearchCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void PerformContactSearch2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// Delegates are immutable: attaching or detaching a handler builds a new delegate. A handler
    /// removed after a completion's invocation has started still runs for that one completion.
    /// </summary>
    public delegate void PostDataCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void PreChunkFaxQueueDataCompletedEventHandler(object sender, PreChunkFaxQueueDataCompletedEventArgs e);
    public class PreChunkFaxQueueDataCompletedEventArgs : AsyncCompletedEventArgs { internal PreChunkFaxQueueDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void RetrievePPDBBackendInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SaveClientDisclaimerCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SaveCompressedLinesToServerCompletedEventHandler(object sender, SaveCompressedLinesToServerCompletedEventArgs e);
    public class SaveCompressedLinesToServerCompletedEventArgs : AsyncCompletedEventArgs { internal SaveCompressedLinesToServerCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// SaveCompressedQuoteToServer3 and SaveCompressedQuoteToServer4 each own an args class, and
    /// SaveCompressedLinesToServer owns a third. All three carry the same inherited data.
    /// </summary>
    public delegate void SaveCompressedQuoteToServer3CompletedEventHandler(object sender, SaveCompressedQuoteToServer3CompletedEventArgs e);
    public class SaveCompressedQuoteToServer3CompletedEventArgs : AsyncCompletedEventArgs { internal SaveCompressedQuoteToServer3CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveCompressedQuoteToServer4CompletedEventHandler(object sender, SaveCompressedQuoteToServer4CompletedEventArgs e);
    public class SaveCompressedQuoteToServer4CompletedEventArgs : AsyncCompletedEventArgs { internal SaveCompressedQuoteToServer4CompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveFavoriteCompletedEventHandler(object sender, SaveFavoriteCompletedEventArgs e);
    public class SaveFavoriteCompletedEventArgs : AsyncCompletedEventArgs { internal SaveFavoriteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveFaxQueueDataCompletedEventHandler(object sender, SaveFaxQueueDataCompletedEventArgs e);
    public class SaveFaxQueueDataCompletedEventArgs : AsyncCompletedEventArgs { internal SaveFaxQueueDataCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveLineLevelInstallationChargesCompletedEventHandler(object sender, SaveLineLevelInstallationChargesCompletedEventArgs e);
    public class SaveLineLevelInstallationChargesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveLineLevelInstallationChargesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SavePreferencesCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SaveQuoteNotesCompletedEventHandler(object sender, SaveQuoteNotesCompletedEventArgs e);
    public class SaveQuoteNotesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveQuoteNotesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveQuotePaymentCompletedEventHandler(object sender, SaveQuotePaymentCompletedEventArgs e);
    public class SaveQuotePaymentCompletedEventArgs : AsyncCompletedEventArgs { internal SaveQuotePaymentCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// The Save handlers that own args classes (SKU filtering, template, user discount codes, user
    /// pricing preferences) differ from SavePreferences and SaveClientDisclaimer, which take the
    /// plain base.
    /// </summary>
    public delegate void SaveSKUFilteringInformationCompletedEventHandler(object sender, SaveSKUFilteringInformationCompletedEventArgs e);
    public class SaveSKUFilteringInformationCompletedEventArgs : AsyncCompletedEventArgs { internal SaveSKUFilteringInformationCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveTemplateCompletedEventHandler(object sender, SaveTemplateCompletedEventArgs e);
    public class SaveTemplateCompletedEventArgs : AsyncCompletedEventArgs { internal SaveTemplateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveUserDiscountCodesCompletedEventHandler(object sender, SaveUserDiscountCodesCompletedEventArgs e);
    public class SaveUserDiscountCodesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUserDiscountCodesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SaveUserPricingPreferencesCompletedEventHandler(object sender, SaveUserPricingPreferencesCompletedEventArgs e);
    public class SaveUserPricingPreferencesCompletedEventArgs : AsyncCompletedEventArgs { internal SaveUserPricingPreferencesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// SendEmailMessage and SendReportEmail own args classes, while SendUploadQuoteLoggingInfo,
    /// SeperateCallsForEachLine and SetClientDisclaimerAsDefault below take the plain base.
    /// </summary>
    public delegate void SendEmailMessageCompletedEventHandler(object sender, SendEmailMessageCompletedEventArgs e);
    public class SendEmailMessageCompletedEventArgs : AsyncCompletedEventArgs { internal SendEmailMessageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SendReportEmailCompletedEventHandler(object sender, SendReportEmailCompletedEventArgs e);
    public class SendReportEmailCompletedEventArgs : AsyncCompletedEventArgs { internal SendReportEmailCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void SendUploadQuoteLoggingInfoCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SeperateCallsForEachLineCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SetClientDisclaimerAsDefaultCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SetQuoteStatusCompletedEventHandler(object sender, SetQuoteStatusCompletedEventArgs e);
    public class SetQuoteStatusCompletedEventArgs : AsyncCompletedEventArgs { internal SetQuoteStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UnlockProjectCompletedEventHandler(object sender, UnlockProjectCompletedEventArgs e);
    public class UnlockProjectCompletedEventArgs : AsyncCompletedEventArgs { internal UnlockProjectCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UnlockQuoteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// UpdateChildQuoteFlag, UpdateDealerIntegrationStatus, UpdateQuoteErrorStatusAndMessage and
    /// UpdateQuoteWorkflowStatus own args classes. UpdateProjectName and
    /// UpdateTerminalServerLoginFlag take the plain base.
    /// </summary>
    public delegate void UpdateChildQuoteFlagCompletedEventHandler(object sender, UpdateChildQuoteFlagCompletedEventArgs e);
    public class UpdateChildQuoteFlagCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateChildQuoteFlagCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UpdateDealerIntegrationStatusCompletedEventHandler(object sender, UpdateDealerIntegrationStatusCompletedEventArgs e);
    public class UpdateDealerIntegrationStatusCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateDealerIntegrationStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UpdateProjectNameCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// UpdateQuoteDealerIntegrationFlag owns an args class, but UpdateQuoteDealerIntegrationFlag2
    /// takes the plain base, so moving a subscriber from one event to the other changes the
    /// handler's parameter type.
    /// </summary>
    public delegate void UpdateQuoteDealerIntegrationFlagCompletedEventHandler(object sender, UpdateQuoteDealerIntegrationFlagCompletedEventArgs e);
    public class UpdateQuoteDealerIntegrationFlagCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateQuoteDealerIntegrationFlagCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UpdateQuoteDealerIntegrationFlag2CompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void UpdateQuoteErrorStatusAndMessageCompletedEventHandler(object sender, UpdateQuoteErrorStatusAndMessageCompletedEventArgs e);
    public class UpdateQuoteErrorStatusAndMessageCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateQuoteErrorStatusAndMessageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UpdateQuoteWorkflowStatusCompletedEventHandler(object sender, UpdateQuoteWorkflowStatusCompletedEventArgs e);
    public class UpdateQuoteWorkflowStatusCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateQuoteWorkflowStatusCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// UpdateQuotesDealerIntegrationFlags, in the plural, is a third independent pair beside the
    /// two single-quote flag handlers above.
    /// </summary>
    public delegate void UpdateQuotesDealerIntegrationFlagsCompletedEventHandler(object sender, UpdateQuotesDealerIntegrationFlagsCompletedEventArgs e);
    public class UpdateQuotesDealerIntegrationFlagsCompletedEventArgs : AsyncCompletedEventArgs { internal UpdateQuotesDealerIntegrationFlagsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    public delegate void UpdateTerminalServerLoginFlagCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// ValidateLineItemMasterIDs owns an args class, and like the rest it carries only what
    /// AsyncCompletedEventArgs carries.
    /// </summary>
    public delegate void ValidateLineItemMasterIDsCompletedEventHandler(object sender, ValidateLineItemMasterIDsCompletedEventArgs e);
    public class ValidateLineItemMasterIDsCompletedEventArgs : AsyncCompletedEventArgs { internal ValidateLineItemMasterIDsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }
    /// <summary>
    /// These declarations sit directly in the namespace, not nested in QuoteService, so code names
    /// them by namespace alone, e.g. sQuote.WillQuoteExceedClientCreditLimitCompletedEventHandler.
    /// </summary>
    public delegate void WillQuoteExceedClientCreditLimitCompletedEventHandler(object sender, WillQuoteExceedClientCreditLimitCompletedEventArgs e);
    public class WillQuoteExceedClientCreditLimitCompletedEventArgs : AsyncCompletedEventArgs { internal WillQuoteExceedClientCreditLimitCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) { } }

    public partial class QuoteService {

        /// <summary>
        /// Hands the call to InvokeAsync and returns; the outcome arrives later through
        /// OnGetDXFForLineItemOperationCompleted. The userState given here is returned unchanged as
        /// e.UserState, which is how a subscriber tells overlapping calls apart.
        /// </summary>
        public void GetDXFForLineItemAsync(string quotePONumber, string lineNumber, bool includeDimensions, bool includeText, object userState) {
            // The SendOrPostCallback is created only while the field is still null, normally on
            // the first call. Later calls on the same proxy then reuse one delegate instead of
            // allocating a new one each time.
            if ((this.GetDXFForLineItemOperationCompleted == null)) {
                // The callback targets this instance's completion method, which ties each
                // completion to the proxy that started the call.
                this.GetDXFForLineItemOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDXFForLineItemOperationCompleted);
            }
            // Arguments travel by position in the object array, so their order must match the
            // operation's parameter order. Example: GetDXFForLineItemAsync("Q100", "3", true,
            // false, tag) sends { "Q100", "3", true, false } with both bools boxed, names the
            // operation "GetDXFForLineItem", and has the completion delivered to the cached
            // callback with tag as its state.
            this.InvokeAsync("GetDXFForLineItem", new object[] {
                        quotePONumber,
                        lineNumber,
                        includeDimensions,
                        includeText}, this.GetDXFForLineItemOperationCompleted, userState);
        }

        /// <summary>
        /// Runs when InvokeAsync reports a GetDXFForLineItem call as finished, and turns the report
        /// it receives into the public completion event.
        /// </summary>
        private void OnGetDXFForLineItemOperationCompleted(object arg) {
            // With no subscriber the completion is dropped, error included, so a failed call with
            // no handler attached leaves no trace.
            if ((this.GetDXFForLineItemCompleted != null)) {
                // A direct cast: an argument of any other type would throw InvalidCastException
                // here instead of raising the event.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Copies only Error, Cancelled and UserState into a new plain
                // AsyncCompletedEventArgs and raises the event with this proxy as sender. Example:
                // a call started with tag that ended in an exception arrives with e.Error set to
                // that exception, e.Cancelled false and e.UserState == tag.
                this.GetDXFForLineItemCompleted(this, new AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Same start pattern for the ObtainStockUnitUnitConfiguration operation. SKUID is the only
        /// value sent, and the operation name string passed on must match the service's operation
        /// name exactly.
        /// </summary>
        public void ObtainStockUnitUnitConfigurationAsync(int SKUID, object userState) {
            if ((this.ObtainStockUnitUnitConfigurationOperationCompleted == null)) {
                // Created lazily and then cached, as for GetDXFForLineItem, so calls after the
                // first reuse the same callback.
                this.ObtainStockUnitUnitConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnObtainStockUnitUnitConfigurationOperationCompleted);
            }
            // The int is boxed into a one-element array: ObtainStockUnitUnitConfigurationAsync(42,
            // null) sends { 42 }, and its completion reports UserState as null.
            this.InvokeAsync("ObtainStockUnitUnitConfiguration", new object[] {
                        SKUID}, this.ObtainStockUnitUnitConfigurationOperationCompleted, userState);
        }

        /// <summary>
        /// Completion side of ObtainStockUnitUnitConfigurationAsync; it takes the same check, cast
        /// and raise steps as OnGetDXFForLineItemOperationCompleted.
        /// </summary>
        private void OnObtainStockUnitUnitConfigurationOperationCompleted(object arg) {
            // The check comes before the cast, so without a subscriber arg is never inspected.
            if ((this.ObtainStockUnitUnitConfigurationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Only the error, the cancellation flag and the state are forwarded, with this
                // proxy as sender.
                this.ObtainStockUnitUnitConfigurationCompleted(this, new AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
