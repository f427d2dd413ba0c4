/*
 * Wraps a set of data access overrides so that each call runs inside a LogMethod scope and is then
 * forwarded, with the same arguments, to the inner object held in m_oRemoteDataAccessSQL. Every
 * override follows the same path. It builds a LogMethod from the inner object's MachineID, UserID
 * and ConnectionString plus the name of the running override. It then calls the same-named member
 * on the inner object and hands back that result untouched. Because the LogMethod sits in a using
 * statement, it is disposed right after the inner call returns or throws, so its lifetime brackets
 * exactly that one forwarded call. No state lives here apart from the inner object.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Reflection;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.StockUnitDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// R17 Wrapper class that logs all the calls to the performance logging.
    /// </summary>
    partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// The result is whatever the inner object returns, with no caching or checking, so an
        /// unknown QuoteID or a false AddQuoteChildren behaves exactly as it would on the inner
        /// object.
        /// </summary>
        public override QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            // The using statement disposes oLog in a finally step, so the LogMethod is closed even
            // when the inner call throws, and the exception still reaches the caller unchanged.
            // The name comes from reflection on this override, giving "GetQuoteLimitedInfo" here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteLimitedInfo(QuoteID, AddQuoteChildren);
        }

        /// <summary>
        /// This overload passes the same name, "GetQuoteLimitedInfo", to LogMethod as the one
        /// above, because MethodBase.Name holds no parameter list. Entries from the two overloads
        /// therefore cannot be told apart by name alone.
        /// </summary>
        public override QuoteLimitedInfoList GetQuoteLimitedInfo( string projectName, int maxNum, List<Guid> quoteIDsToSkip)
        {
            // maxNum and quoteIDsToSkip go through as given; this wrapper does no range check on
            // maxNum and no null or empty check on the list.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteLimitedInfo(projectName, maxNum, quoteIDsToSkip);
        }

        public override LockReason GetQuoteLock(Guid QuoteID, Guid userID)
        {
            // MachineID, UserID and ConnectionString are read from the inner object on every call,
            // not copied into this wrapper. The values given to LogMethod therefore follow
            // whatever the inner object holds at that moment.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteLock(QuoteID, userID);
        }

        public override Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs)
        {
            // The quoteIDs reference is handed straight on, so the inner call works on the
            // caller's own list instance, and an empty or null list arrives there as it is.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteNotesForQuotes(quoteIDs);
        }

        public override string GetQuoteNumber(Guid QuoteID)
        {
            // The using resource is built before its body runs, so all four LogMethod arguments
            // are evaluated, and the LogMethod exists, before GetQuoteNumber is reached on the
            // inner object.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteNumber(QuoteID);
        }

        public override QuotePaymentList GetQuotePaymentsToRefundForClient(Guid clientID)
        {
            // The returned list is the inner object's instance; this wrapper makes no copy of it
            // and adds no filtering.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotePaymentsToRefundForClient(clientID);
        }

        public override CommonLibrary.Preferences.clsPreferencesList GetQuotePreferences(Guid QuoteID, bool AllPrefs)
        {
            // The short name CommonLibrary.Preferences resolves because this class sits inside the
            // ZALDETIA namespace, and C# looks in enclosing namespaces. AllPrefs is forwarded
            // unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotePreferences(QuoteID, AllPrefs);
        }

        public override QuotePrintHeaderList GetQuotePrintHeaders(Guid userID, bool IncludeAssignedHeader)
        {
            // userID here is the caller's argument and can differ from the inner object's UserID
            // given to LogMethod; only the argument is forwarded to the inner call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotePrintHeaders(userID, IncludeAssignedHeader);
        }

        public override QuoteRowSchemaVersions GetQuoteSchemaVersion(string QuoteNumber)
        {
            // A null literal passed to GetQuoteSchemaVersion selects this string overload at
            // compile time, because Guid is a value type. The null QuoteNumber is then forwarded
            // without a check.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteSchemaVersion(QuoteNumber);
        }

        public override QuoteRowSchemaVersions GetQuoteSchemaVersion(Guid QuoteID)
        {
            // Logs under the same name, "GetQuoteSchemaVersion", as the string overload, so the
            // QuoteID and QuoteNumber forms look alike in the LogMethod name.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteSchemaVersion(QuoteID);
        }

        public override List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate)
        {
            // The four int, Guid and DateTime arguments are forwarded in the same order.
            // minimumOrderDate passes as given, including DateTime.MinValue or any default value.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotesForUserByDealerFlag(userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate);
        }

        public override List<Guid> GetQuotesForUserByDealerFlag(Guid userID, int quoteStatus, int dealerIntegrationFlag, DateTime minimumOrderDate, int pendingIntegrationTimeLimit)
        {
            // The five-argument overload forwards to the matching five-argument inner overload,
            // not to the four-argument one. Both still log as "GetQuotesForUserByDealerFlag".
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotesForUserByDealerFlag(userID, quoteStatus, dealerIntegrationFlag, minimumOrderDate, pendingIntegrationTimeLimit);
        }

        public override QuoteStatus GetQuoteStatus(Guid QuoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteStatus(QuoteID);
        }

        /// <see cref="ARemoteDataAccessSQL"/>
        public override QuoteWithReleasableScreensList GetQuotesWithReleasableScreens(int Option)
        {
            // Option is a plain int, and any value, including zero or a negative number, reaches
            // the inner call without validation here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuotesWithReleasableScreens(Option);
        }

        public override DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
        {
            // The using has no braces, so its body is just this return statement, and the scope
            // covers only the inner call. The returned DataTable is not disposed by this wrapper;
            // only oLog is.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
            return m_oRemoteDataAccessSQL.GetQuoteTaskSearchResults( SearchParameters );
        }

        /// <see cref="ARemoteDataAccessSQL"/>
        public override QuoteTaskList GetQuoteTasksForUser(
            Guid userID,
            bool manufacturer,
            List<Int32> groupIDs,
            bool bShowInactive,
            bool bShowFinished,
            int iStartIndex,
            int iPageLength,
            QuoteTaskSortOptions eOption)
        {
            // iStartIndex and iPageLength pass through untouched, and this wrapper does no paging
            // arithmetic or bounds check. The eight arguments must stay in the inner overload's
            // order, since bShowInactive and bShowFinished are both bool and a swap would still
            // compile.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteTasksForUser(userID, manufacturer, groupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption);
        }

        /// <see cref="ARemoteDataAccessSQL"/>
        public override QuoteVerificationPendingActions GetQuoteVerificationPendingActionForQuote(Guid QuoteID)
        {
            // The QuoteID is forwarded as is; for Guid.Empty, whatever the inner object returns
            // comes back unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteVerificationPendingActionForQuote(QuoteID);
        }

        /// <see cref="ARemoteDataAccessSQL"/>
        public override QuoteVerificationStatuses GetQuoteVerificationStatus(Guid QuoteID)
        {
            // The result value is returned directly from inside the using, so oLog is disposed
            // after the value is computed and before the caller receives it.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteVerificationStatus(QuoteID);
        }

        public override QuoteWFInfo GetQuoteWFInfo(Guid quoteID)
        {
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteWFInfo(quoteID);
        }

        /// <summary>
        /// Takes the same paging and sort inputs as GetQuoteTasksForUser but has no groupIDs list
        /// or show flags, and all five arguments are forwarded in order.
        /// </summary>
        public override QuoteWFInfoList GetQuoteWFInfosForUser(
            Guid userID,
            bool manufacturer,
            int iStartIndex,
            int iPageLength,
            QuoteWFInfoSortOptions eOption)
        {
            // eOption is forwarded as the same enum value; an undefined numeric value cast to
            // QuoteWFInfoSortOptions would pass through unchecked.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetQuoteWFInfosForUser(userID, manufacturer, iStartIndex, iPageLength, eOption);
        }

        public override RapidResponseCategoryList GetRapidResponseCategories()
        {
            // No call argument is ever given to LogMethod in these overrides; it only receives the
            // three identity values and the method name. A parameterless call like this one
            // therefore gets the same kind of logging context as one with arguments.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRapidResponseCategories();
        }

        public override RapidResponseReasonList GetRapidResponseReasons()
        {
            // The list comes straight from the inner object on each call; nothing is held here
            // between calls.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRapidResponseReasons();
        }

        public override RapidResponseTypeList GetRapidResponseTypes()
        {
            // Same shape as the two methods above: the LogMethod scope, then a parameterless
            // forward.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRapidResponseTypes();
        }

        /// <summary>
        /// Six bool parameters are forwarded by position.
        /// </summary>
        public override ReasonCodeList GetReasonCodes(bool OnlyActive, bool OnCreditMemo, bool OnReturns, bool OnOrderEntry,
            bool OnService, bool AllowDeleted)
        {
            // A change to the order of these six booleans on either side would still compile, so
            // the order here must match the inner overload exactly, or filters would silently
            // shift.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetReasonCodes(OnlyActive, OnCreditMemo, OnReturns, OnOrderEntry, OnService, AllowDeleted);
        }

        public override BaseRemotingMessageLogDetailDisplayList GetRemotingMessageLogDetailForDisplay(int ID)
        {
            // The int ID is forwarded unchanged, with no check for zero or negative values.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRemotingMessageLogDetailForDisplay(ID);
        }

        public override AuditRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(AuditRemotingMessageLogSearch search)
        {
            // C# picks among the GetRemotingMessageLogForDisplay overloads from the static type of
            // search. This AuditRemotingMessageLogSearch version therefore reaches the inner
            // overload that takes the same type.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRemotingMessageLogForDisplay(search);
        }

        public override FunctionRemotingMessageLogDisplayList GetRemotingMessageLogForDisplay(FunctionRemotingMessageLogSearch search)
        {
            // The FunctionRemotingMessageLogSearch counterpart of the method above; both log under
            // one name but return different list types.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRemotingMessageLogForDisplay(search);
        }

        public override DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID)
        {
            // The DataTable is built by the inner call and passed back as is, without disposal
            // here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetResourceSchedulingSearchResultInfoForQuote(quoteID);
        }

        public override ResponsibilityCodeList GetResponsibilityCodes()
        {
            // This is a parameterless forward, so only the LogMethod scope is added around the
            // inner call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetResponsibilityCodes();
        }

        public override string GetRestoreQuoteUser()
        {
            // A null or empty string from the inner call is returned unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetRestoreQuoteUser();
        }

        public override CommonLibrary.SalesRepList GetSalesPeople(Nullable<Guid> ClientID)
        {
            // ClientID is Nullable<Guid>, and a null value is forwarded as null, so the no-client
            // case is handled entirely by the inner call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesPeople(ClientID);
        }

        public override CommonLibrary.SalesRep GetSalesPerson(Guid ID)
        {
            // ID goes through unchanged, and a null result from the inner call would be returned
            // as is.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesPerson(ID);
        }

        public override Guid GetSalesRepID(string SalesRepCode)
        {
            // A null or empty SalesRepCode is forwarded without a check, and the Guid result,
            // Guid.Empty included, comes straight from the inner call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesRepID(SalesRepCode);
        }

        public override int GetSalesRepWindowStore(Guid SalesRepID)
        {
            // The int result is returned without mapping or range checks.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesRepWindowStore(SalesRepID);
        }

        public override CommonLibrary.SalesTerritoryList GetSalesTerritories()
        {
            // Returns the inner object's list without change.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesTerritories();
        }

        public override CommonLibrary.SalesTerritoryList GetSalesTerritoriesForUser(System.Guid userID, bool isManufacturer)
        {
            // System.Guid here is the same type as the bare Guid used elsewhere. isManufacturer is
            // forwarded as given.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSalesTerritoriesForUser(userID, isManufacturer);
        }

        public override DataTable GetSchedulableHeldItemsForQuote(Guid gQuoteID)
        {
            // gQuoteID is forwarded unchanged, and the returned DataTable is left for the caller
            // to manage.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSchedulableHeldItemsForQuote(gQuoteID);
        }

        public override List<ResourceSchedulingClassLibrary.ContactObject> GetSchedulableUsers(int licenseID)
        {
            // The using body is still only this return statement; the blank line after it is
            // outside the scope's work.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSchedulableUsers(licenseID);

        }

        public override void GetScheduledQuoteTaskHistory(int quoteTaskID, ref DataTable historicalInfo)
        {
            // historicalInfo travels by ref, so if the inner call assigns a new DataTable, the
            // caller's variable sees it. Any assignment made before an exception also stays, while
            // oLog is still disposed.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                m_oRemoteDataAccessSQL.GetScheduledQuoteTaskHistory(quoteTaskID, ref historicalInfo);
        }

        public override ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext)
        {
            // quoteWFTaskID and userContext are both int, and they are forwarded in this order
            // with no range check.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetScheduledTaskQuoteDetails(quoteWFTaskID, userContext);
        }

        public override DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID)
        {
            // dtDate is forwarded with its Kind and time part unchanged; this wrapper does not
            // trim it to a date.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetScheduleInfoForGroupByDate(dtDate, iResourceGroupID);
        }



        public override SecuritySettingsList GetSecuritySettings()
        {
            // The settings list is returned as the inner object produced it.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSecuritySettings();
        }

        public override DateTime GetServerTime()
        {
            // The DateTime is produced by the inner call, which runs after LogMethod is
            // constructed, so it reflects the moment of that call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetServerTime();
        }

        public override ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForAppointment(ResourceSchedulingClassLibrary.AppointmentObject Appointment, Int32 userContext)
        {
            // The Appointment reference is forwarded, not copied, so any change the inner call
            // makes to it is seen by the caller.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetServiceInfoForAppointment(Appointment, userContext);
        }

        /// <see cref="ARemoteDataAccessSQL"/>
        public override ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForQuote(Guid QuoteID, Int32 userContext)
        {
            // Although this line sits at the same indent as the using, it is still the using's
            // single-statement body, so the scope matches every other override.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
            return m_oRemoteDataAccessSQL.GetServiceInfoForQuote(QuoteID, userContext);
        }

        public override ServiceOrderList GetServiceOrders(Guid gClientID)
        {
            // gClientID is forwarded unchanged, and the returned list is the inner object's
            // instance.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetServiceOrders(gClientID);
        }

        public override DataTable GetServiceQuoteSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
        {
            // Forwards the same filter type as GetQuoteTaskSearchResults but to a different inner
            // member, and it returns a DataTable that is not disposed here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetServiceQuoteSearchResults(SearchParameters);
        }

        public override ReasonCodeList GetServiceReasonCodes()
        {
            // This is a parameterless forward returning the inner object's ReasonCodeList.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetServiceReasonCodes();
        }


        public override DateTime GetShipDate(Guid QuoteID)
        {
            // Like GetServiceInfoForQuote, this uses the braceless using with its body on the next
            // line, so oLog covers only this call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
            return m_oRemoteDataAccessSQL.GetShipDate(QuoteID);
        }

        public override DayOfWeek GetShipDay(Guid ShippingID)
        {
            // DayOfWeek is the System enum, and the value comes unchanged from the inner call.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
            return m_oRemoteDataAccessSQL.GetShipDay(ShippingID);
        }

        public override ZALDETIA.CommonLibrary.ShippingBranch GetShippingBranch(Guid ID)
        {
            // The type is spelled out in full as ZALDETIA.CommonLibrary.ShippingBranch; the result
            // is returned as is.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingBranch(ID);
        }

        public override ShippingBranchList GetShippingBranches()
        {
            // Returns the inner object's ShippingBranchList without filtering.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingBranches();
        }

        public override List<Guid> GetShippingBranchIdsForProductGroup(string productGroupName)
        {
            // A null or empty productGroupName reaches the inner call without a check here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingBranchIdsForProductGroup(productGroupName);
        }

        public override int GetShippingCompletionReportForClient(Guid clientID, out bool sendByFax)
        {
            // sendByFax is passed as out straight to the inner call, which assigns it. C# treats
            // that forwarded out argument as this method's assignment, so the wrapper never sets
            // it itself.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingCompletionReportForClient(clientID, out sendByFax);
        }

        public override ZALDETIA.CommonLibrary.Scheduling.ShippingMethod GetShippingMethod(Guid ID)
        {
            // ID is forwarded, and the ShippingMethod result is returned unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingMethod(ID);
        }

        public override string GetShippingMethodName(Guid shippingMethodID)
        {
            // shippingMethodID goes through as is, and the string result is not trimmed or
            // null-checked.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingMethodName(shippingMethodID);
        }

        public override ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList GetShippingMethods(Nullable<Guid> ClientShippingID, bool OnlyVisibleToConsumer)
        {
            // ClientShippingID may be null and is forwarded as null, while OnlyVisibleToConsumer
            // passes unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingMethods(ClientShippingID, OnlyVisibleToConsumer);
        }

        public override ZALDETIA.CommonLibrary.Scheduling.ShippingZone GetShippingZone(Guid ID)
        {
            // This is a single-Guid lookup forwarded unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingZone(ID);
        }

        public override ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList GetShippingZoneList()
        {
            // A parameterless forward, returning the typed ShippingZoneList.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingZoneList();
        }

        public override string GetShippingZoneName(Guid shippingZoneID)
        {
            // shippingZoneID is forwarded, and the name string comes back exactly as the inner
            // call returns it.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingZoneName(shippingZoneID);
        }

        public override System.Data.DataSet GetShippingZones()
        {
            // The DataSet is returned as produced, and like the DataTable results it is not
            // disposed by this wrapper.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetShippingZones();
        }

        public override SpecialOrderDisplayList GetSpecialOrderLines(Int32 SpecialUnitStatus, String SearchCriteria, DateTime[] DateParameters)
        {
            // The DateParameters array reference is forwarded, not copied, so the inner call sees
            // the caller's array. A null array or one of any length is not checked here.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderLines(SpecialUnitStatus, SearchCriteria, DateParameters);
        }

        public override SpecialOrderDisplayList GetSpecialOrderLinesDynamic(Int32 SpecialUnitStatus, String QuoteNumber, string SearchCriteria, DateTime[] DateParameters)
        {
            // The four-argument GetSpecialOrderLinesDynamic maps to the inner overload with the
            // same four parameters, keeping SpecialUnitStatus, QuoteNumber, SearchCriteria and
            // DateParameters in this order.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderLinesDynamic(SpecialUnitStatus, QuoteNumber, SearchCriteria, DateParameters);
        }

        public override SpecialOrderDisplayList GetSpecialOrderLinesDynamic(Int32 SpecialUnitStatus, String QuoteNumber, string SearchCriteria, bool IncludeClientsTable, string ColumnsFromClientsTable, DateTime[] DateParameters)
        {
            // The six-argument overload also forwards IncludeClientsTable and
            // ColumnsFromClientsTable, and the ColumnsFromClientsTable string passes unchanged. It
            // logs under the same name as the four-argument form.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderLinesDynamic(SpecialUnitStatus, QuoteNumber, SearchCriteria, IncludeClientsTable, ColumnsFromClientsTable, DateParameters);
        }

        public override SpecialOrderDisplayList GetSpecialOrderQuotesDynamic(Int32 SpecialUnitStatus, String QuoteNumber)
        {
            // The inner result is returned directly, and nothing after the return affects it.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderQuotesDynamic(SpecialUnitStatus, QuoteNumber); ;
        }

        public override Guid GetSpecialOrderStatusAssignment(Guid QuoteID, int Status)
        {
            // Status is an int forwarded without range checks, and the Guid result comes straight
            // back.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderStatusAssignment(QuoteID, Status);
        }

        public override SpecialOrderStatusList GetSpecialOrderStatuses()
        {
            // This is a parameterless forward returning the inner object's status list.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSpecialOrderStatuses();
        }

        public override DateTime GetSynchronizationTableLastModified(ParadigmPlus.WebCommon.LocalSynchronizationTableType tableType)
        {
            // tableType is written with its ParadigmPlus.WebCommon namespace because no using
            // directive in this class brings that namespace in, and it is forwarded unchanged.
            using (LogMethod oLog = new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, MethodInfo.GetCurrentMethod().Name))
                return m_oRemoteDataAccessSQL.GetSynchronizationTableLastModified(tableType);
        }
    }
}
