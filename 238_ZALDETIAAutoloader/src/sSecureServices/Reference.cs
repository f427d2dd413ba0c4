/*
 * Every delegate here follows the standard .NET event shape of an object sender plus an args
 * object, so any method with a matching signature can be attached through a method-group
 * conversion. The sender argument is whichever object raises the event.
 */
namespace ZALDETIA.Autoloader.sSecureServices {
    /// <summary>
    /// Delegates whose second parameter is an operation-specific args type, like this one, only
    /// accept handlers written for that exact type. A handler for GetClients therefore cannot be
    /// hooked to another operation's event, even when the two args types look alike, and the
    /// compiler rejects the attempt.
    /// </summary>
    public delegate void GetClientsCompletedEventHandler(object sender, GetClientsCompletedEventArgs e);
    public delegate void GetUserMgtDataCompletedEventHandler(object sender, GetUserMgtDataCompletedEventArgs e);
    public delegate void GetUserSecurityXMLCompletedEventHandler(object sender, GetUserSecurityXMLCompletedEventArgs e);
    /// <summary>
    /// This delegate takes the plain System.ComponentModel.AsyncCompletedEventArgs, which carries
    /// only Error, Cancelled and UserState. A handler learns whether the call failed or was
    /// cancelled, but it receives no result value to inspect.
    /// </summary>
    public delegate void SetUserSecurityXMLCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// RemoveUser, RemoveUserToClient, CreateUser and CreateUserClient have the same signature as
    /// SetUserSecurityXML, so one method taking an object and an AsyncCompletedEventArgs can be
    /// attached to all five events. Such a shared handler must tell the operations apart by which
    /// event it was attached to or by e.UserState, because the args carry nothing else.
    /// </summary>
    public delegate void RemoveUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void RemoveUserToClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CreateUserCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CreateUserClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// Like most delegates in this file, this one has its own args type, so its handler signature
    /// cannot be shared with the user-management delegates above it.
    /// </summary>
    public delegate void GetUserMinMaxMarginsCompletedEventHandler(object sender, GetUserMinMaxMarginsCompletedEventArgs e);
    public delegate void GetAllMessageOfTheDayCompletedEventHandler(object sender, GetAllMessageOfTheDayCompletedEventArgs e);
    public delegate void GetServerCultureCompletedEventHandler(object sender, GetServerCultureCompletedEventArgs e);
    public delegate void GetLastMsgOfTheDayUpdatedCompletedEventHandler(object sender, GetLastMsgOfTheDayUpdatedCompletedEventArgs e);
    public delegate void GetClientNotesCompletedEventHandler(object sender, GetClientNotesCompletedEventArgs e);
    public delegate void GetClientNoteTypesCompletedEventHandler(object sender, GetClientNoteTypesCompletedEventArgs e);
    public delegate void GetPayTermsCompletedEventHandler(object sender, GetPayTermsCompletedEventArgs e);
    public delegate void GetClientsPayTermsCompletedEventHandler(object sender, GetClientsPayTermsCompletedEventArgs e);
    public delegate void GetSalesRepCompletedEventHandler(object sender, GetSalesRepCompletedEventArgs e);
    public delegate void GetClientsSalesRepCompletedEventHandler(object sender, GetClientsSalesRepCompletedEventArgs e);
    public delegate void GetShippingBranchesCompletedEventHandler(object sender, GetShippingBranchesCompletedEventArgs e);
    /// <summary>
    /// The TimeStamp and TimeStamp2 delegates are distinct types with distinct args types. Code
    /// that moves from one operation to the other must change both the handler's parameter type and
    /// the event it subscribes to.
    /// </summary>
    public delegate void GetClientExternalClientSearchUpdateTimeStampCompletedEventHandler(object sender, GetClientExternalClientSearchUpdateTimeStampCompletedEventArgs e);
    public delegate void GetClientExternalClientSearchUpdateTimeStamp2CompletedEventHandler(object sender, GetClientExternalClientSearchUpdateTimeStamp2CompletedEventArgs e);
    public delegate void GetShippingMethodsCompletedEventHandler(object sender, GetShippingMethodsCompletedEventArgs e);
    public delegate void GetTwoStepCompaniesForClientsCompletedEventHandler(object sender, GetTwoStepCompaniesForClientsCompletedEventArgs e);
    public delegate void GetShippingZonesCompletedEventHandler(object sender, GetShippingZonesCompletedEventArgs e);
    public delegate void GetBusinessSegmentsCompletedEventHandler(object sender, GetBusinessSegmentsCompletedEventArgs e);
    public delegate void GetUserBusinessSegmentsCompletedEventHandler(object sender, GetUserBusinessSegmentsCompletedEventArgs e);
    public delegate void GetOrderTypesCompletedEventHandler(object sender, GetOrderTypesCompletedEventArgs e);
    public delegate void GetSecuritySettingsCompletedEventHandler(object sender, GetSecuritySettingsCompletedEventArgs e);
    /// <summary>
    /// GetSecuritySettings and GetSecuritySettings2 likewise use separate delegate and args types,
    /// so a handler for one never runs for the other.
    /// </summary>
    public delegate void GetSecuritySettings2CompletedEventHandler(object sender, GetSecuritySettings2CompletedEventArgs e);
    public delegate void GetCustomLineTypesCompletedEventHandler(object sender, GetCustomLineTypesCompletedEventArgs e);
    /// <summary>
    /// The tax-code family has one delegate per variant: plain, ByDate, List and ListByDate for
    /// billing, and plain, ByDate and ByDateObj for groups and schedules. None of them shares an
    /// args type, so a handler for the plain variant does not fire for a ByDate variant, and each
    /// variant needs its own handler.
    /// </summary>
    public delegate void GetTaxCodeForBillingCompletedEventHandler(object sender, GetTaxCodeForBillingCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingByDateCompletedEventHandler(object sender, GetTaxCodeForBillingByDateCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingListCompletedEventHandler(object sender, GetTaxCodeForBillingListCompletedEventArgs e);
    public delegate void GetTaxCodeForBillingListByDateCompletedEventHandler(object sender, GetTaxCodeForBillingListByDateCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsCompletedEventHandler(object sender, GetTaxCodeGroupsCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsByDateCompletedEventHandler(object sender, GetTaxCodeGroupsByDateCompletedEventArgs e);
    public delegate void GetTaxCodeGroupsByDateObjCompletedEventHandler(object sender, GetTaxCodeGroupsByDateObjCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleCompletedEventHandler(object sender, GetTaxCodeScheduleCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleByDateCompletedEventHandler(object sender, GetTaxCodeScheduleByDateCompletedEventArgs e);
    public delegate void GetTaxCodeScheduleByDateObjCompletedEventHandler(object sender, GetTaxCodeScheduleByDateObjCompletedEventArgs e);
    public delegate void GetReasonCodesCompletedEventHandler(object sender, GetReasonCodesCompletedEventArgs e);
    public delegate void GetResponsibilityCodesCompletedEventHandler(object sender, GetResponsibilityCodesCompletedEventArgs e);
    public delegate void GetClientInstallersCompletedEventHandler(object sender, GetClientInstallersCompletedEventArgs e);
    public delegate void GetAccessoryManagementCompletedEventHandler(object sender, GetAccessoryManagementCompletedEventArgs e);
    public delegate void GetCustomSetupChargesCompletedEventHandler(object sender, GetCustomSetupChargesCompletedEventArgs e);
    public delegate void GetUserCacheOptionsCompletedEventHandler(object sender, GetUserCacheOptionsCompletedEventArgs e);
    public delegate void GetFaxDataTypeCompletedEventHandler(object sender, GetFaxDataTypeCompletedEventArgs e);
    public delegate void GetAllWarrantiesCompletedEventHandler(object sender, GetAllWarrantiesCompletedEventArgs e);
    public delegate void GetAllWarrantyLengthsCompletedEventHandler(object sender, GetAllWarrantyLengthsCompletedEventArgs e);
    public delegate void GetDataSetFromLicensedProcedureCompletedEventHandler(object sender, GetDataSetFromLicensedProcedureCompletedEventArgs e);
    public delegate void GetClientDisclaimersForUserCompletedEventHandler(object sender, GetClientDisclaimersForUserCompletedEventArgs e);
    /// <summary>
    /// AddToEmailQueue is one of nine delegates here that use the plain AsyncCompletedEventArgs.
    /// The others are the five user-security delegates above, plus DeleteAppointment,
    /// DeleteResourceGroup and FillHistoricalServiceTable. For all nine, success shows only as
    /// e.Error being null and e.Cancelled being false.
    /// </summary>
    public delegate void AddToEmailQueueCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void CheckUserAccessToResourceSchedulesCompletedEventHandler(object sender, CheckUserAccessToResourceSchedulesCompletedEventArgs e);
    public delegate void CheckUserAvailabilityCompletedEventHandler(object sender, CheckUserAvailabilityCompletedEventArgs e);
    /// <summary>
    /// The outcome of a delete reaches the handler only through e.Error and e.Cancelled, since this
    /// args type holds no result. A handler that never reads them cannot tell a failed delete from
    /// a completed one.
    /// </summary>
    public delegate void DeleteAppointmentCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    public delegate void DeleteResourceGroupCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// FillHistoricalServiceTable completes with no result, while GetHistoricalServiceTable below
    /// has its own args type. A handler written for one therefore cannot be reused for the other.
    /// </summary>
    public delegate void FillHistoricalServiceTableCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);
    /// <summary>
    /// From here to the end of the delegate list, every delegate except DeleteAppointment,
    /// DeleteResourceGroup and FillHistoricalServiceTable uses an operation-specific args type.
    /// </summary>
    public delegate void GetAllUsersCompletedEventHandler(object sender, GetAllUsersCompletedEventArgs e);
    public delegate void GetAppointmentCancellationReasonsCompletedEventHandler(object sender, GetAppointmentCancellationReasonsCompletedEventArgs e);
    public delegate void GetAvailableSchedulePercentagesCompletedEventHandler(object sender, GetAvailableSchedulePercentagesCompletedEventArgs e);
    public delegate void GetClientInformationCompletedEventHandler(object sender, GetClientInformationCompletedEventArgs e);
    public delegate void GetContactsForResourceGroupCompletedEventHandler(object sender, GetContactsForResourceGroupCompletedEventArgs e);
    public delegate void GetHistoricalServiceTableCompletedEventHandler(object sender, GetHistoricalServiceTableCompletedEventArgs e);
    public delegate void GetLineItemsForQuoteCompletedEventHandler(object sender, GetLineItemsForQuoteCompletedEventArgs e);
    public delegate void GetTouchTimeDataSetCompletedEventHandler(object sender, GetTouchTimeDataSetCompletedEventArgs e);
    public delegate void GetTouchTimeInfoForQuoteCompletedEventHandler(object sender, GetTouchTimeInfoForQuoteCompletedEventArgs e);
    public delegate void GetScheduleInfoForGroupByDateCompletedEventHandler(object sender, GetScheduleInfoForGroupByDateCompletedEventArgs e);
    public delegate void GetSchedulableUsersCompletedEventHandler(object sender, GetSchedulableUsersCompletedEventArgs e);
    public delegate void GetServiceInfoForAppointmentCompletedEventHandler(object sender, GetServiceInfoForAppointmentCompletedEventArgs e);
    public delegate void GetServiceInfoForQuoteCompletedEventHandler(object sender, GetServiceInfoForQuoteCompletedEventArgs e);
    public delegate void GetServiceQuoteSearchResultsCompletedEventHandler(object sender, GetServiceQuoteSearchResultsCompletedEventArgs e);
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Each event below is typed by the delegate of the same name declared above, one event per
        /// delegate and in the same order, 71 in all. These are field-like events, so each one is
        /// null until a handler is added. When several handlers are added with +=, every one runs
        /// in the order added. Adding the same handler twice makes it run twice, and each -=
        /// removes only one copy.
        /// </summary>
        public event GetClientsCompletedEventHandler GetClientsCompleted;
        public event GetUserMgtDataCompletedEventHandler GetUserMgtDataCompleted;
        public event GetUserSecurityXMLCompletedEventHandler GetUserSecurityXMLCompleted;
        /// <summary>
        /// SetUserSecurityXMLCompleted and the other events whose delegates use plain
        /// AsyncCompletedEventArgs deliver no return value. A handler should check e.Error and
        /// e.Cancelled before treating the change as having succeeded.
        /// </summary>
        public event SetUserSecurityXMLCompletedEventHandler SetUserSecurityXMLCompleted;
        /// <summary>
        /// Because RemoveUserCompleted and CreateUserCompleted share a signature, a handler can be
        /// attached to the wrong one without any compile error. Check the event name when wiring
        /// them.
        /// </summary>
        public event RemoveUserCompletedEventHandler RemoveUserCompleted;
        public event RemoveUserToClientCompletedEventHandler RemoveUserToClientCompleted;
        public event CreateUserCompletedEventHandler CreateUserCompleted;
        public event CreateUserClientCompletedEventHandler CreateUserClientCompleted;
        public event GetUserMinMaxMarginsCompletedEventHandler GetUserMinMaxMarginsCompleted;
        public event GetAllMessageOfTheDayCompletedEventHandler GetAllMessageOfTheDayCompleted;
        public event GetServerCultureCompletedEventHandler GetServerCultureCompleted;
        public event GetLastMsgOfTheDayUpdatedCompletedEventHandler GetLastMsgOfTheDayUpdatedCompleted;
        public event GetClientNotesCompletedEventHandler GetClientNotesCompleted;
        public event GetClientNoteTypesCompletedEventHandler GetClientNoteTypesCompleted;
        public event GetPayTermsCompletedEventHandler GetPayTermsCompleted;
        public event GetClientsPayTermsCompletedEventHandler GetClientsPayTermsCompleted;
        public event GetSalesRepCompletedEventHandler GetSalesRepCompleted;
        public event GetClientsSalesRepCompletedEventHandler GetClientsSalesRepCompleted;
        public event GetShippingBranchesCompletedEventHandler GetShippingBranchesCompleted;
        /// <summary>
        /// The two timestamp events are independent. Subscribing to one gives no notification when
        /// the other operation finishes.
        /// </summary>
        public event GetClientExternalClientSearchUpdateTimeStampCompletedEventHandler GetClientExternalClientSearchUpdateTimeStampCompleted;
        public event GetClientExternalClientSearchUpdateTimeStamp2CompletedEventHandler GetClientExternalClientSearchUpdateTimeStamp2Completed;
        public event GetShippingMethodsCompletedEventHandler GetShippingMethodsCompleted;
        public event GetTwoStepCompaniesForClientsCompletedEventHandler GetTwoStepCompaniesForClientsCompleted;
        public event GetShippingZonesCompletedEventHandler GetShippingZonesCompleted;
        public event GetBusinessSegmentsCompletedEventHandler GetBusinessSegmentsCompleted;
        public event GetUserBusinessSegmentsCompletedEventHandler GetUserBusinessSegmentsCompleted;
        public event GetOrderTypesCompletedEventHandler GetOrderTypesCompleted;
        /// <summary>
        /// SecuritySettings and SecuritySettings2 completions arrive on separate events. Code that
        /// needs both results must subscribe to both and handle them arriving in either order.
        /// </summary>
        public event GetSecuritySettingsCompletedEventHandler GetSecuritySettingsCompleted;
        public event GetSecuritySettings2CompletedEventHandler GetSecuritySettings2Completed;
        public event GetCustomLineTypesCompletedEventHandler GetCustomLineTypesCompleted;
        /// <summary>
        /// Each tax-code variant raises its own event, so a caller that runs several variants at
        /// once receives separate notifications, with no ordering between them implied by these
        /// declarations.
        /// </summary>
        public event GetTaxCodeForBillingCompletedEventHandler GetTaxCodeForBillingCompleted;
        public event GetTaxCodeForBillingByDateCompletedEventHandler GetTaxCodeForBillingByDateCompleted;
        public event GetTaxCodeForBillingListCompletedEventHandler GetTaxCodeForBillingListCompleted;
        public event GetTaxCodeForBillingListByDateCompletedEventHandler GetTaxCodeForBillingListByDateCompleted;
        public event GetTaxCodeGroupsCompletedEventHandler GetTaxCodeGroupsCompleted;
        public event GetTaxCodeGroupsByDateCompletedEventHandler GetTaxCodeGroupsByDateCompleted;
        public event GetTaxCodeGroupsByDateObjCompletedEventHandler GetTaxCodeGroupsByDateObjCompleted;
        public event GetTaxCodeScheduleCompletedEventHandler GetTaxCodeScheduleCompleted;
        public event GetTaxCodeScheduleByDateCompletedEventHandler GetTaxCodeScheduleByDateCompleted;
        public event GetTaxCodeScheduleByDateObjCompletedEventHandler GetTaxCodeScheduleByDateObjCompleted;
        public event GetReasonCodesCompletedEventHandler GetReasonCodesCompleted;
        public event GetResponsibilityCodesCompletedEventHandler GetResponsibilityCodesCompleted;
        public event GetClientInstallersCompletedEventHandler GetClientInstallersCompleted;
        public event GetAccessoryManagementCompletedEventHandler GetAccessoryManagementCompleted;
        public event GetCustomSetupChargesCompletedEventHandler GetCustomSetupChargesCompleted;
        public event GetUserCacheOptionsCompletedEventHandler GetUserCacheOptionsCompleted;
        public event GetFaxDataTypeCompletedEventHandler GetFaxDataTypeCompleted;
        public event GetAllWarrantiesCompletedEventHandler GetAllWarrantiesCompleted;
        public event GetAllWarrantyLengthsCompletedEventHandler GetAllWarrantyLengthsCompleted;
        public event GetDataSetFromLicensedProcedureCompletedEventHandler GetDataSetFromLicensedProcedureCompleted;
        public event GetClientDisclaimersForUserCompletedEventHandler GetClientDisclaimersForUserCompleted;
        /// <summary>
        /// AddToEmailQueueCompleted reports only success, failure or cancellation, with no data, so
        /// the handler's main job is to act on e.Error.
        /// </summary>
        public event AddToEmailQueueCompletedEventHandler AddToEmailQueueCompleted;
        public event CheckUserAccessToResourceSchedulesCompletedEventHandler CheckUserAccessToResourceSchedulesCompleted;
        public event CheckUserAvailabilityCompletedEventHandler CheckUserAvailabilityCompleted;
        /// <summary>
        /// DeleteAppointmentCompleted and DeleteResourceGroupCompleted share a signature with
        /// AddToEmailQueueCompleted. The compiler will not catch a handler attached to the wrong
        /// one of them.
        /// </summary>
        public event DeleteAppointmentCompletedEventHandler DeleteAppointmentCompleted;
        public event DeleteResourceGroupCompletedEventHandler DeleteResourceGroupCompleted;
        public event FillHistoricalServiceTableCompletedEventHandler FillHistoricalServiceTableCompleted;
        /// <summary>
        /// GetAllUsersCompleted and GetSchedulableUsersCompleted use different args types. A
        /// handler for one cannot be attached to the other, even though both deal with users.
        /// </summary>
        public event GetAllUsersCompletedEventHandler GetAllUsersCompleted;
        public event GetAppointmentCancellationReasonsCompletedEventHandler GetAppointmentCancellationReasonsCompleted;
        public event GetAvailableSchedulePercentagesCompletedEventHandler GetAvailableSchedulePercentagesCompleted;
        public event GetClientInformationCompletedEventHandler GetClientInformationCompleted;
        public event GetContactsForResourceGroupCompletedEventHandler GetContactsForResourceGroupCompleted;
        public event GetHistoricalServiceTableCompletedEventHandler GetHistoricalServiceTableCompleted;
        public event GetLineItemsForQuoteCompletedEventHandler GetLineItemsForQuoteCompleted;
        public event GetTouchTimeDataSetCompletedEventHandler GetTouchTimeDataSetCompleted;
        public event GetTouchTimeInfoForQuoteCompletedEventHandler GetTouchTimeInfoForQuoteCompleted;
        public event GetScheduleInfoForGroupByDateCompletedEventHandler GetScheduleInfoForGroupByDateCompleted;
        public event GetSchedulableUsersCompletedEventHandler GetSchedulableUsersCompleted;
        public event GetServiceInfoForAppointmentCompletedEventHandler GetServiceInfoForAppointmentCompleted;
        public event GetServiceInfoForQuoteCompletedEventHandler GetServiceInfoForQuoteCompleted;
        /// <summary>
        /// Handlers stay attached to this instance until they are removed with -=, so a long-lived
        /// client keeps every subscriber's target object reachable. Handlers added for a single
        /// call must be removed afterwards, or they accumulate and run again each time the event is
        /// raised later.
        /// </summary>
        public event GetServiceQuoteSearchResultsCompletedEventHandler GetServiceQuoteSearchResultsCompleted;
    }
}
