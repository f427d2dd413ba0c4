/*
 * Wraps remote SOAP operations of the SecureServices web service as client-side methods on a
 * partial proxy class derived from SoapHttpClientProtocol. Most operations come in three calling
 * styles: a blocking call through Invoke, a Begin/End pair built on IAsyncResult, and an
 * event-based Async call. The Async call finishes through a cached SendOrPostCallback that runs a
 * private On...OperationCompleted handler, which then raises the public Completed event. Every
 * style names the operation by a string, and the framework takes the SOAP action, namespace and
 * parameter layout from the attributed synchronous method of that name, so each string and its
 * synchronous signature must stay in step. Replies come back as an object array with the
 * ReturnCodes result in slot 0 and any string output in slot 1. The only state the styles share is
 * the per-operation callback field, which is created on the first Async call and reused
 * afterwards.
 */
namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event GetDataForLocalSyncCompletedEventHandler GetDataForLocalSyncCompleted;

        /// <summary>
        /// Completion events in this class follow the pattern of the handlers further down: the
        /// event is checked for null before it is raised, so a finished call with no subscriber,
        /// including any error it carries, is simply dropped.
        /// </summary>
        public event GetQBMSConnectionTicketForClientCompletedEventHandler GetQBMSConnectionTicketForClientCompleted;
        
        /// <remarks/>
        public event HasTemplatesCompletedEventHandler HasTemplatesCompleted;
        
        /// <remarks/>
        public event GetLoginSynchronizationCategoriesCompletedEventHandler GetLoginSynchronizationCategoriesCompleted;
        
        /// <remarks/>
        public event GetLoginSynchronizationCategories2CompletedEventHandler GetLoginSynchronizationCategories2Completed;

        /// <summary>
        /// A handler attached here must match the ResetPasswordCompletedEventHandler delegate.
        /// Attaching the same handler twice makes it run twice for each raise, as with any
        /// multicast event.
        /// </summary>
        public event ResetPasswordCompletedEventHandler ResetPasswordCompleted;
        
        /// <summary>
        /// Because this is a field-like event, only code inside this class can raise it; outside
        /// code can only attach or detach handlers with += and -=.
        /// </summary>
        public event GetSystemMarginSettingsCompletedEventHandler GetSystemMarginSettingsCompleted;
        
        /// <remarks/>
        public event SaveClientCompletedEventHandler SaveClientCompleted;
        
        /// <remarks/>
        public event GetClientListForContactInfoCompletedEventHandler GetClientListForContactInfoCompleted;
        
        /// <remarks/>
        public event GetLocalizationsCompletedEventHandler GetLocalizationsCompleted;
        
        /// <remarks/>
        public event GetAllLocalizationsCompletedEventHandler GetAllLocalizationsCompleted;
        
        /// <remarks/>
        public event QuoteTaskHasAppointmentsCompletedEventHandler QuoteTaskHasAppointmentsCompleted;
        
        /// <remarks/>
        public event SaveClientToSalesRepCompletedEventHandler SaveClientToSalesRepCompleted;
        
        /// <remarks/>
        public event SumOfLineItemsCompletedEventHandler SumOfLineItemsCompleted;
        
        /// <remarks/>
        public event GetClientsForScheduledQuoteTasksCompletedEventHandler GetClientsForScheduledQuoteTasksCompleted;
        
        /// <remarks/>
        public event GetQuoteTaskSearchResultsCompletedEventHandler GetQuoteTaskSearchResultsCompleted;
        
        /// <remarks/>
        public event GetScheduledTaskQuoteDetailsCompletedEventHandler GetScheduledTaskQuoteDetailsCompleted;
        
        /// <remarks/>
        public event GetMiscDataCompletedEventHandler GetMiscDataCompleted;
        
        /// <remarks/>
        public event GetTrainingDataCompletedEventHandler GetTrainingDataCompleted;
        
        /// <remarks/>
        public event NeedAUsernameCompletedEventHandler NeedAUsernameCompleted;
        
        /// <remarks/>
        public event GetAttributeSignOffDisclaimerCompletedEventHandler GetAttributeSignOffDisclaimerCompleted;
        
        /// <remarks/>
        public event SaveAttributeSignOffDisclaimerCompletedEventHandler SaveAttributeSignOffDisclaimerCompleted;
        
        /// <remarks/>
        public event DeleteAttributeSignOffDisclaimerCompletedEventHandler DeleteAttributeSignOffDisclaimerCompleted;
        
        /// <remarks/>
        public event GetSalesTerritoriesForUserCompletedEventHandler GetSalesTerritoriesForUserCompleted;
        
        /// <summary>
        /// The proxy instance holds every subscriber, so a proxy that stays alive keeps its
        /// handlers' target objects alive too. Detach with -= when a listening object is being
        /// discarded.
        /// </summary>
        public event GetAllCustomerPriceItemsCompletedEventHandler GetAllCustomerPriceItemsCompleted;
        
        /// <remarks/>
        public event GetMachineNameCompletedEventHandler GetMachineNameCompleted;
        
        /// <remarks/>
        public event GetClientNameCompletedEventHandler GetClientNameCompleted;
        
        /// <remarks/>
        public event GetShippingMethodNameCompletedEventHandler GetShippingMethodNameCompleted;
        
        /// <remarks/>
        public event GetShippingZoneNameCompletedEventHandler GetShippingZoneNameCompleted;
        
        /// <remarks/>
        public event GetTwoStepCompanyNameCompletedEventHandler GetTwoStepCompanyNameCompleted;
        
        /// <remarks/>
        public event InitializeVersioningCompletedEventHandler InitializeVersioningCompleted;
        
        /// <remarks/>
        public event GetTranslatedPrefsGlobalChangesCompletedEventHandler GetTranslatedPrefsGlobalChangesCompleted;
        
        /// <remarks/>
        public event GetBrandVersionFilteringRulesCompletedEventHandler GetBrandVersionFilteringRulesCompleted;
        
        /// <remarks/>
        public event GetCentralizedProductFilterRuleVersionsCompletedEventHandler GetCentralizedProductFilterRuleVersionsCompleted;
        
        /// <remarks/>
        public event GetUserQuotePrintHeaderLastUpdateCompletedEventHandler GetUserQuotePrintHeaderLastUpdateCompleted;
        
        /// <remarks/>
        public event GetQuotePrintHeadersCompletedEventHandler GetQuotePrintHeadersCompleted;
        
        /// <remarks/>
        public event GetGlobalSettingsCompletedEventHandler GetGlobalSettingsCompleted;
        
        /// <remarks/>
        public event GetAllPricingProfilesCompletedEventHandler GetAllPricingProfilesCompleted;
        
        /// <remarks/>
        public event GetProductTreeOverlayImageToFilePathsCompletedEventHandler GetProductTreeOverlayImageToFilePathsCompleted;
        
        /// <remarks/>
        public event AddLockCompletedEventHandler AddLockCompleted;
        
        /// <remarks/>
        public event GetUserDiscountsVersionedCompletedEventHandler GetUserDiscountsVersionedCompleted;
        
        /// <remarks/>
        public event GetUserGroupsVersionedCompletedEventHandler GetUserGroupsVersionedCompleted;
        
        /// <remarks/>
        public event GetUserGroupsCompletedEventHandler GetUserGroupsCompleted;
        
        /// <remarks/>
        public event AuthenticateUserSimple2CompletedEventHandler AuthenticateUserSimple2Completed;
        
        /// <remarks/>
        public event AuthenticateUserSimple3CompletedEventHandler AuthenticateUserSimple3Completed;
        
        /// <remarks/>
        public event AuthenticateUserSimpleCompletedEventHandler AuthenticateUserSimpleCompleted;
        
        /// <remarks/>
        public event AuthenticateUserAppCompletedEventHandler AuthenticateUserAppCompleted;
        
        /// <remarks/>
        public event AuthenticateUserCompletedEventHandler AuthenticateUserCompleted;
        
        /// <remarks/>
        public event IsAliveCompletedEventHandler IsAliveCompleted;
        
        /// <remarks/>
        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;
        
        /// <remarks/>
        public event GetClientsForUser2CompletedEventHandler GetClientsForUser2Completed;
        
        /// <remarks/>
        public event GetClientsForUserVersionedCompletedEventHandler GetClientsForUserVersionedCompleted;
        
        /// <remarks/>
        public event GetUserClientNameCompletedEventHandler GetUserClientNameCompleted;
        
        /// <remarks/>
        public event GetCenterpointDBPasswordCompletedEventHandler GetCenterpointDBPasswordCompleted;
        
        /// <remarks/>
        public event GetClientsCompletedEventHandler GetClientsCompleted;
        
        /// <remarks/>
        public event GetUserMgtDataCompletedEventHandler GetUserMgtDataCompleted;
        
        /// <remarks/>
        public event GetUserSecurityXMLCompletedEventHandler GetUserSecurityXMLCompleted;
        
        /// <remarks/>
        public event SetUserSecurityXMLCompletedEventHandler SetUserSecurityXMLCompleted;
        
        /// <remarks/>
        public event RemoveUserCompletedEventHandler RemoveUserCompleted;
        
        /// <remarks/>
        public event RemoveUserToClientCompletedEventHandler RemoveUserToClientCompleted;
        
        /// <remarks/>
        public event CreateUserClientCompletedEventHandler CreateUserClientCompleted;
        
        /// <remarks/>
        public event GetUserMinMaxMarginsCompletedEventHandler GetUserMinMaxMarginsCompleted;
        
        /// <remarks/>
        public event GetAllMessageOfTheDayCompletedEventHandler GetAllMessageOfTheDayCompleted;
        
        /// <remarks/>
        public event GetMessageOfTheDayToApplicationsCompletedEventHandler GetMessageOfTheDayToApplicationsCompleted;
        
        /// <remarks/>
        public event GetServerCultureCompletedEventHandler GetServerCultureCompleted;
        
        /// <remarks/>
        public event GetLastMsgOfTheDayUpdatedCompletedEventHandler GetLastMsgOfTheDayUpdatedCompleted;
        
        /// <remarks/>
        public event GetClientNotesCompletedEventHandler GetClientNotesCompleted;
        
        /// <remarks/>
        public event GetClientNoteTypesCompletedEventHandler GetClientNoteTypesCompleted;
        
        /// <remarks/>
        public event GetPayTermsCompletedEventHandler GetPayTermsCompleted;
        
        /// <remarks/>
        public event GetClientsPayTermsCompletedEventHandler GetClientsPayTermsCompleted;
        
        /// <remarks/>
        public event GetSalesRepCompletedEventHandler GetSalesRepCompleted;
        
        /// <remarks/>
        public event GetClientsSalesRepCompletedEventHandler GetClientsSalesRepCompleted;
        
        /// <remarks/>
        public event GetShippingBranchesCompletedEventHandler GetShippingBranchesCompleted;
        
        /// <remarks/>
        public event GetClientExternalClientSearchUpdateTimeStampCompletedEventHandler GetClientExternalClientSearchUpdateTimeStampCompleted;
        
        /// <remarks/>
        public event GetClientExternalClientSearchUpdateTimeStamp2CompletedEventHandler GetClientExternalClientSearchUpdateTimeStamp2Completed;
        
        /// <remarks/>
        public event GetShippingMethodsCompletedEventHandler GetShippingMethodsCompleted;
        
        /// <remarks/>
        public event GetTwoStepCompaniesForClientsCompletedEventHandler GetTwoStepCompaniesForClientsCompleted;
        
        /// <remarks/>
        public event GetShippingZonesCompletedEventHandler GetShippingZonesCompleted;
        
        /// <remarks/>
        public event GetBusinessSegmentsCompletedEventHandler GetBusinessSegmentsCompleted;
        
        /// <remarks/>
        public event GetUserBusinessSegmentsCompletedEventHandler GetUserBusinessSegmentsCompleted;
        
        /// <remarks/>
        public event GetUserBusinessSegmentsVersionedCompletedEventHandler GetUserBusinessSegmentsVersionedCompleted;
        
        /// <remarks/>
        public event GetOrderTypesCompletedEventHandler GetOrderTypesCompleted;
        
        /// <remarks/>
        public event GetSecuritySettingsCompletedEventHandler GetSecuritySettingsCompleted;
        
        /// <remarks/>
        public event GetSecuritySettings2CompletedEventHandler GetSecuritySettings2Completed;
        
        /// <remarks/>
        public event GetCustomLineTypesCompletedEventHandler GetCustomLineTypesCompleted;
        
        /// <remarks/>
        public event GetCustomLineTypesVersionedCompletedEventHandler GetCustomLineTypesVersionedCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingVersionedCompletedEventHandler GetTaxCodeForBillingVersionedCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingCompletedEventHandler GetTaxCodeForBillingCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingByDateCompletedEventHandler GetTaxCodeForBillingByDateCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingListCompletedEventHandler GetTaxCodeForBillingListCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingListByDateCompletedEventHandler GetTaxCodeForBillingListByDateCompleted;
        
        /// <remarks/>
        public event GetTaxCodesForClientVersionedCompletedEventHandler GetTaxCodesForClientVersionedCompleted;
        
        /// <remarks/>
        public event GetTaxCodeGroupsCompletedEventHandler GetTaxCodeGroupsCompleted;
        
        /// <remarks/>
        public event GetTaxCodeGroupsByDateCompletedEventHandler GetTaxCodeGroupsByDateCompleted;
        
        /// <remarks/>
        public event GetTaxCodeGroupsByDateObjCompletedEventHandler GetTaxCodeGroupsByDateObjCompleted;
        
        /// <remarks/>
        public event GetTaxCodeScheduleCompletedEventHandler GetTaxCodeScheduleCompleted;
        
        /// <remarks/>
        public event GetTaxCodeScheduleByDateCompletedEventHandler GetTaxCodeScheduleByDateCompleted;
        
        /// <remarks/>
        public event GetTaxCodeScheduleByDateObjCompletedEventHandler GetTaxCodeScheduleByDateObjCompleted;
        
        /// <remarks/>
        public event GetReasonCodesCompletedEventHandler GetReasonCodesCompleted;
        
        /// <remarks/>
        public event GetResponsibilityCodesCompletedEventHandler GetResponsibilityCodesCompleted;
        
        /// <remarks/>
        public event GetClientInstallersCompletedEventHandler GetClientInstallersCompleted;
        
        /// <remarks/>
        public event GetAccessoryManagementCompletedEventHandler GetAccessoryManagementCompleted;
        
        /// <remarks/>
        public event GetCustomSetupChargesCompletedEventHandler GetCustomSetupChargesCompleted;
        
        /// <remarks/>
        public event GetUserCacheOptionsCompletedEventHandler GetUserCacheOptionsCompleted;
        
        /// <remarks/>
        public event GetFaxDataTypeCompletedEventHandler GetFaxDataTypeCompleted;
        
        /// <remarks/>
        public event GetAllWarrantiesCompletedEventHandler GetAllWarrantiesCompleted;
        
        /// <remarks/>
        public event GetAllWarrantyLengthsCompletedEventHandler GetAllWarrantyLengthsCompleted;
        
        /// <remarks/>
        public event GetDataSetFromLicensedProcedureCompletedEventHandler GetDataSetFromLicensedProcedureCompleted;
        
        /// <remarks/>
        public event GetClientDisclaimersForUserCompletedEventHandler GetClientDisclaimersForUserCompleted;
        
        /// <remarks/>
        public event AddToEmailQueueCompletedEventHandler AddToEmailQueueCompleted;
        
        /// <remarks/>
        public event CheckUserAccessToResourceSchedulesCompletedEventHandler CheckUserAccessToResourceSchedulesCompleted;
        
        /// <remarks/>
        public event CheckUserAvailabilityCompletedEventHandler CheckUserAvailabilityCompleted;
        
        /// <remarks/>
        public event DeleteAppointmentCompletedEventHandler DeleteAppointmentCompleted;
        
        /// <remarks/>
        public event DeleteResourceGroupCompletedEventHandler DeleteResourceGroupCompleted;
        
        /// <remarks/>
        public event FillHistoricalServiceTableCompletedEventHandler FillHistoricalServiceTableCompleted;
        
        /// <remarks/>
        public event GetAllUsersCompletedEventHandler GetAllUsersCompleted;
        
        /// <remarks/>
        public event GetAppointmentCancellationReasonsCompletedEventHandler GetAppointmentCancellationReasonsCompleted;
        
        /// <remarks/>
        public event GetAvailableSchedulePercentagesCompletedEventHandler GetAvailableSchedulePercentagesCompleted;
        
        /// <remarks/>
        public event GetClientInformationCompletedEventHandler GetClientInformationCompleted;
        
        /// <remarks/>
        public event GetContactsForResourceGroupCompletedEventHandler GetContactsForResourceGroupCompleted;
        
        /// <remarks/>
        public event GetHistoricalServiceTableCompletedEventHandler GetHistoricalServiceTableCompleted;
        
        /// <remarks/>
        public event GetLineItemsForQuoteCompletedEventHandler GetLineItemsForQuoteCompleted;
        
        /// <remarks/>
        public event GetTouchTimeDataSetCompletedEventHandler GetTouchTimeDataSetCompleted;
        
        /// <remarks/>
        public event KeyExchangeCompletedEventHandler KeyExchangeCompleted;
        
        /// <remarks/>
        public event AuthenticateUserAppVersionedCompletedEventHandler AuthenticateUserAppVersionedCompleted;
        
        /// <remarks/>
        public event GetUserLastUpdateCompletedEventHandler GetUserLastUpdateCompleted;
        
        /// <remarks/>
        public event GetUserEmailCompletedEventHandler GetUserEmailCompleted;
        
        /// <remarks/>
        public event GetDealerVendorsCompletedEventHandler GetDealerVendorsCompleted;
        
        /// <remarks/>
        public event GetPKVendorsCompletedEventHandler GetPKVendorsCompleted;
        
        /// <remarks/>
        public event LoadWorkflowStatusCompletedEventHandler LoadWorkflowStatusCompleted;
        
        /// <remarks/>
        public event LoadWorkflowGroupCompletedEventHandler LoadWorkflowGroupCompleted;
        
        /// <remarks/>
        public event LoadEnvironmentInfoCompletedEventHandler LoadEnvironmentInfoCompleted;
        
        /// <remarks/>
        public event GetAllWorkflowsCompletedEventHandler GetAllWorkflowsCompleted;
        
        /// <remarks/>
        public event SaveWorkflowCompletedEventHandler SaveWorkflowCompleted;
        
        /// <remarks/>
        public event DeleteWorkflowCompletedEventHandler DeleteWorkflowCompleted;
        
        /// <remarks/>
        public event GetAllTasksCompletedEventHandler GetAllTasksCompleted;
        
        /// <remarks/>
        public event SaveTaskCompletedEventHandler SaveTaskCompleted;
        
        /// <remarks/>
        public event GetAllWorkflowGroupsCompletedEventHandler GetAllWorkflowGroupsCompleted;
        
        /// <remarks/>
        public event GetWorkflowGroupCompletedEventHandler GetWorkflowGroupCompleted;
        
        /// <remarks/>
        public event SaveWorkflowGroupCompletedEventHandler SaveWorkflowGroupCompleted;
        
        /// <remarks/>
        public event GetCountTasksWithWorkflowGroupCompletedEventHandler GetCountTasksWithWorkflowGroupCompleted;
        
        /// <remarks/>
        public event GetCountTasksWithTaskIDCompletedEventHandler GetCountTasksWithTaskIDCompleted;
        
        /// <remarks/>
        public event DeleteWorkflowGroupCompletedEventHandler DeleteWorkflowGroupCompleted;
        
        /// <remarks/>
        public event DeleteTaskCompletedEventHandler DeleteTaskCompleted;
        
        /// <remarks/>
        public event FindWorkflowCompletedEventHandler FindWorkflowCompleted;
        
        /// <remarks/>
        public event SaveQuoteWFInfoCompletedEventHandler SaveQuoteWFInfoCompleted;
        
        /// <remarks/>
        public event DeleteQuoteWFInfoCompletedEventHandler DeleteQuoteWFInfoCompleted;
        
        /// <remarks/>
        public event GetAllQuoteWFInfosCompletedEventHandler GetAllQuoteWFInfosCompleted;
        
        /// <remarks/>
        public event GetQuoteWFInfosForUserCompletedEventHandler GetQuoteWFInfosForUserCompleted;
        
        /// <remarks/>
        public event GetQuoteTasksForUserCompletedEventHandler GetQuoteTasksForUserCompleted;
        
        /// <remarks/>
        public event GetCustomProcessQuoteTasksForUserCompletedEventHandler GetCustomProcessQuoteTasksForUserCompleted;
        
        /// <remarks/>
        public event GetCustomProcessTasksForUserCompletedEventHandler GetCustomProcessTasksForUserCompleted;
        
        /// <remarks/>
        public event GetLineItemInfoCompletedEventHandler GetLineItemInfoCompleted;
        
        /// <remarks/>
        public event GetLineItemInfoVersionedCompletedEventHandler GetLineItemInfoVersionedCompleted;
        
        /// <remarks/>
        public event GetNotificationsCountForUserCompletedEventHandler GetNotificationsCountForUserCompleted;
        
        /// <remarks/>
        public event GetNotificationsForUserCompletedEventHandler GetNotificationsForUserCompleted;
        
        /// <remarks/>
        public event GetQuoteWFInfoCompletedEventHandler GetQuoteWFInfoCompleted;
        
        /// <remarks/>
        public event SaveWorkflowUnavailableDatesCompletedEventHandler SaveWorkflowUnavailableDatesCompleted;
        
        /// <remarks/>
        public event GetWorkflowUnavailableDatesCompletedEventHandler GetWorkflowUnavailableDatesCompleted;
        
        /// <remarks/>
        public event GetLicenseIDsForUserCompletedEventHandler GetLicenseIDsForUserCompleted;
        
        /// <remarks/>
        public event GetLicenseIDForClientCompletedEventHandler GetLicenseIDForClientCompleted;
        
        /// <remarks/>
        public event GetLicensedApplicationsCompletedEventHandler GetLicensedApplicationsCompleted;
        
        /// <remarks/>
        public event GetLicensesCompletedEventHandler GetLicensesCompleted;
        
        /// <remarks/>
        public event GetClientsToLicensesCompletedEventHandler GetClientsToLicensesCompleted;
        
        /// <remarks/>
        public event DealerCallBackNeedsQuestionCompletedEventHandler DealerCallBackNeedsQuestionCompleted;
        
        /// <remarks/>
        public event DealerCallBackSaveResponseCompletedEventHandler DealerCallBackSaveResponseCompleted;
        
        /// <remarks/>
        public event GetInstallationChargesAllCompletedEventHandler GetInstallationChargesAllCompleted;
        
        /// <remarks/>
        public event GetInstallationChargesAllVersionedCompletedEventHandler GetInstallationChargesAllVersionedCompleted;
        
        /// <remarks/>
        public event GetInstallationCategoriesCompletedEventHandler GetInstallationCategoriesCompleted;
        
        /// <remarks/>
        public event GetInstallationCategoriesVersionedCompletedEventHandler GetInstallationCategoriesVersionedCompleted;
        
        /// <remarks/>
        public event InstallationCategoriesDeleteCompletedEventHandler InstallationCategoriesDeleteCompleted;
        
        /// <remarks/>
        public event SaveInstallationCategoryListCompletedEventHandler SaveInstallationCategoryListCompleted;
        
        /// <remarks/>
        public event DeleteInstallationChargesCompletedEventHandler DeleteInstallationChargesCompleted;
        
        /// <remarks/>
        public event SaveInstallationChargesCompletedEventHandler SaveInstallationChargesCompleted;
        
        /// <remarks/>
        public event AuthenticateMachineIDCompletedEventHandler AuthenticateMachineIDCompleted;
        
        /// <remarks/>
        public event GetClientsToReportsAssociationSettingCompletedEventHandler GetClientsToReportsAssociationSettingCompleted;
        
        /// <remarks/>
        public event GetClientTaxCodesCompletedEventHandler GetClientTaxCodesCompleted;
        
        /// <remarks/>
        public event GetPriceBooksCompletedEventHandler GetPriceBooksCompleted;
        
        /// <remarks/>
        public event GetQuoteHeaderExpandableFieldsCompletedEventHandler GetQuoteHeaderExpandableFieldsCompleted;
        
        /// <remarks/>
        public event GetQuoteTemplatesCompletedEventHandler GetQuoteTemplatesCompleted;
        
        /// <remarks/>
        public event GetDealerCustomerPaymentTermsCompletedEventHandler GetDealerCustomerPaymentTermsCompleted;
        
        /// <remarks/>
        public event GetDealerCustomerPaymentTermsListCompletedEventHandler GetDealerCustomerPaymentTermsListCompleted;
        
        /// <remarks/>
        public event GetExcludeDaysCompletedEventHandler GetExcludeDaysCompleted;
        
        /// <remarks/>
        public event GetDiscountCodesCompletedEventHandler GetDiscountCodesCompleted;
        
        /// <remarks/>
        public event GetPreferencesGlobalChangesCompletedEventHandler GetPreferencesGlobalChangesCompleted;
        
        /// <remarks/>
        public event GetPreferencesGlobalChanges2CompletedEventHandler GetPreferencesGlobalChanges2Completed;
        
        /// <remarks/>
        public event GetPreferencesGlobalChangesTranslationsCompletedEventHandler GetPreferencesGlobalChangesTranslationsCompleted;
        
        /// <remarks/>
        public event GetServerTimeStampCompletedEventHandler GetServerTimeStampCompleted;
        
        /// <remarks/>
        public event FillUserDataVersionedCompletedEventHandler FillUserDataVersionedCompleted;
        
        /// <remarks/>
        public event FillUserDataCompletedEventHandler FillUserDataCompleted;
        
        /// <remarks/>
        public event GetAllReportsCompletedEventHandler GetAllReportsCompleted;
        
        /// <remarks/>
        public event GetClientsToReportsCompletedEventHandler GetClientsToReportsCompleted;
        
        /// <remarks/>
        public event GetPromotionsCompletedEventHandler GetPromotionsCompleted;
        
        /// <remarks/>
        public event GetPromotions2CompletedEventHandler GetPromotions2Completed;
        
        /// <remarks/>
        public event GetPromotionsForClientsCompletedEventHandler GetPromotionsForClientsCompleted;
        
        /// <remarks/>
        public event GetPromotionsForClients2CompletedEventHandler GetPromotionsForClients2Completed;
        
        /// <remarks/>
        public event GetPromotionDiscountsCompletedEventHandler GetPromotionDiscountsCompleted;
        
        /// <remarks/>
        public event GetPromotionDiscounts2CompletedEventHandler GetPromotionDiscounts2Completed;
        
        /// <remarks/>
        public event GetPromotionsDiscountOverridesForClientsCompletedEventHandler GetPromotionsDiscountOverridesForClientsCompleted;
        
        /// <remarks/>
        public event GetPromotionsDiscountOverridesForClients2CompletedEventHandler GetPromotionsDiscountOverridesForClients2Completed;
        
        /// <remarks/>
        public event GetDiscountsCompletedEventHandler GetDiscountsCompleted;
        
        /// <remarks/>
        public event GetDiscountsVersionedCompletedEventHandler GetDiscountsVersionedCompleted;
        
        /// <remarks/>
        public event GetDiscounts2CompletedEventHandler GetDiscounts2Completed;
        
        /// <remarks/>
        public event GetUserDiscountsCompletedEventHandler GetUserDiscountsCompleted;
        
        /// <remarks/>
        public event GetUserDiscounts2CompletedEventHandler GetUserDiscounts2Completed;
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProductTreeNodeOverlayImages", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetProductTreeNodeOverlayImages(out string compressedproductTreeOverlayImageRuleList) {
            // Invoke sends the request and blocks until the reply has been parsed; the empty
            // argument array means the request wrapper element carries no parameters. A SOAP fault
            // or transport failure surfaces as an exception here, so in that case no ReturnCodes
            // value and no output string are produced.
            object[] results = this.Invoke("GetProductTreeNodeOverlayImages", new object[0]);
            // Slot 1 of the response holds the out parameter; the plain reference cast passes a
            // null through unchanged, so callers should be ready for a null string.
            compressedproductTreeOverlayImageRuleList = ((string)(results[1]));
            // Slot 0 is the method's return value, unboxed to ReturnCodes. The out argument is set
            // on the line above because C# requires every out parameter to be assigned before a
            // normal return.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetProductTreeNodeOverlayImages(System.AsyncCallback callback, object asyncState) {
            // Starts the same request without blocking and returns the IAsyncResult that must
            // later be passed to EndGetProductTreeNodeOverlayImages. Callback may be null; the
            // caller can then wait on or poll the returned handle instead.
            return this.BeginInvoke("GetProductTreeNodeOverlayImages", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetProductTreeNodeOverlayImages(System.IAsyncResult asyncResult, out string compressedproductTreeOverlayImageRuleList) {
            // EndInvoke waits for the call started by the Begin method and yields the same
            // two-slot array that Invoke returns. A fault raised during the call is rethrown here,
            // not in the callback.
            object[] results = this.EndInvoke(asyncResult);
            // Same slot layout as the synchronous path: the compressed rule list string is in slot
            // 1 and may be null.
            compressedproductTreeOverlayImageRuleList = ((string)(results[1]));
            // The return code in slot 0 is available only after EndInvoke has returned
            // successfully.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetProductTreeNodeOverlayImagesAsync() {
            // A null userState leaves the call untracked: several such calls may be in flight at
            // once, but none can be told apart by state in the completion event.
            this.GetProductTreeNodeOverlayImagesAsync(null);
        }
        
        /// <remarks/>
        public void GetProductTreeNodeOverlayImagesAsync(object userState) {
            // The callback delegate is created only on first use and kept in a field, so later
            // Async calls reuse one instance instead of allocating a new delegate each time.
            if ((this.GetProductTreeNodeOverlayImagesOperationCompleted == null)) {
                // It points at the private handler below, which turns the framework's generic
                // InvokeCompletedEventArgs into the operation-specific event arguments.
                this.GetProductTreeNodeOverlayImagesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetProductTreeNodeOverlayImagesOperationCompleted);
            }
            // InvokeAsync returns at once. The reply is delivered by posting the callback through
            // the synchronization context captured when this method was called, so a call started
            // on a UI thread raises its Completed event on that same thread.
            this.InvokeAsync("GetProductTreeNodeOverlayImages", new object[0], this.GetProductTreeNodeOverlayImagesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Receives the finished operation from the framework; the parameter is typed object only
        /// because SendOrPostCallback requires that signature.
        /// </summary>
        private void OnGetProductTreeNodeOverlayImagesOperationCompleted(object arg) {
            // When nothing is subscribed, the result, its error and its cancellation flag are all
            // discarded. A caller using the Async method must attach the event before starting the
            // call to see any outcome.
            if ((this.GetProductTreeNodeOverlayImagesCompleted != null)) {
                // InvokeAsync hands this callback an InvokeCompletedEventArgs, which is why the
                // direct cast is used instead of a type test.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are forwarded unchanged, with this proxy
                // as sender. A handler should check Error and Cancelled before relying on any
                // returned value.
                this.GetProductTreeNodeOverlayImagesCompleted(this, new GetProductTreeNodeOverlayImagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RemoveLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes RemoveLock(int lockID) {
            // lockID is boxed into a one-element array whose position matches the single parameter
            // of the attributed RemoveLock method. Invoke reads parameter names and types from
            // that method to build the request body.
            object[] results = this.Invoke("RemoveLock", new object[] {
                        lockID});
            // With no out parameters, only slot 0 is used; the array carries just the ReturnCodes
            // value telling whether the lock removal succeeded on the server side.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginRemoveLock(int lockID, System.AsyncCallback callback, object asyncState) {
            // The Begin variant has no SOAP attribute of its own; passing the string RemoveLock
            // makes the framework reuse the synchronous method's metadata, so renaming that method
            // without changing this string breaks the call.
            return this.BeginInvoke("RemoveLock", new object[] {
                        lockID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndRemoveLock(System.IAsyncResult asyncResult) {
            // Blocks if the call has not finished yet, and rethrows any failure the call met, so
            // wrap this in the same error handling as the synchronous RemoveLock.
            object[] results = this.EndInvoke(asyncResult);
            // Only the return code is read, because the RemoveLock operation returns no output
            // string.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void RemoveLockAsync(int lockID) {
            // Convenience overload that starts an untracked call by passing null as the user
            // state.
            this.RemoveLockAsync(lockID, null);
        }
        
        /// <remarks/>
        public void RemoveLockAsync(int lockID, object userState) {
            // Same lazy set-up as the other Async methods: the RemoveLock callback field is filled
            // once and shared by every later call on this proxy.
            if ((this.RemoveLockOperationCompleted == null)) {
                // Binds the cached callback to OnRemoveLockOperationCompleted, which raises
                // RemoveLockCompleted.
                this.RemoveLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveLockOperationCompleted);
            }
            // Sends lockID in the same one-element layout as the blocking call; the user state
            // travels with the operation and comes back unchanged in the completion arguments.
            this.InvokeAsync("RemoveLock", new object[] {
                        lockID}, this.RemoveLockOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs on the captured synchronization context once the RemoveLock reply or failure is
        /// known.
        /// </summary>
        private void OnRemoveLockOperationCompleted(object arg) {
            // Skips raising when no handler is attached, so an error from an unobserved
            // RemoveLockAsync call goes unreported.
            if ((this.RemoveLockCompleted != null)) {
                // The framework-supplied arguments carry the raw results array that the event-args
                // object wraps.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Builds the RemoveLock-specific arguments from the four framework fields and
                // raises the event synchronously on the current thread.
                this.RemoveLockCompleted(this, new RemoveLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientListForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientListForUser(System.Guid userID, bool manufacturer, bool displayIntegrationID, out string outputParams) {
            // The arguments go in declaration order, userID, manufacturer, displayIntegrationID,
            // because the array is matched to the synchronous method's parameters by position.
            // Swapping the two bools would still compile but would send each flag in the other's
            // place.
            object[] results = this.Invoke("GetClientListForUser", new object[] {
                        userID,
                        manufacturer,
                        displayIntegrationID});
            // outputParams comes from slot 1 of the reply; its content is passed on as a raw
            // string and is not parsed here.
            outputParams = ((string)(results[1]));
            // For example, a reply of [code, "..."] sets outputParams to the string and returns
            // code. If Invoke throws, neither value is assigned, and the exception propagates to
            // the caller.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientListForUser(System.Guid userID, bool manufacturer, bool displayIntegrationID, System.AsyncCallback callback, object asyncState) {
            // Packs the three arguments in the same order as the blocking call; the pending result
            // must be collected with EndGetClientListForUser.
            return this.BeginInvoke("GetClientListForUser", new object[] {
                        userID,
                        manufacturer,
                        displayIntegrationID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientListForUser(System.IAsyncResult asyncResult, out string outputParams) {
            // Pairs with BeginGetClientListForUser; passing an IAsyncResult from a different Begin
            // call would try to read a reply of the wrong shape.
            object[] results = this.EndInvoke(asyncResult);
            // The out string sits in slot 1, exactly as in the synchronous method.
            outputParams = ((string)(results[1]));
            // Slot 0 again holds the ReturnCodes value, unboxed directly.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientListForUserAsync(System.Guid userID, bool manufacturer, bool displayIntegrationID) {
            // Delegates to the four-argument overload with a null state, so the client list
            // request is untracked.
            this.GetClientListForUserAsync(userID, manufacturer, displayIntegrationID, null);
        }
        
        /// <remarks/>
        public void GetClientListForUserAsync(System.Guid userID, bool manufacturer, bool displayIntegrationID, object userState) {
            // Checks the cached completion callback for this operation and creates it only when it
            // is still unset.
            if ((this.GetClientListForUserOperationCompleted == null)) {
                // Wraps OnGetClientListForUserOperationCompleted so the framework can post it back
                // through the captured context.
                this.GetClientListForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientListForUserOperationCompleted);
            }
            // Starts the non-blocking request with the same positional argument order; a non-null
            // userState lets the handler tell overlapping client-list requests apart.
            this.InvokeAsync("GetClientListForUser", new object[] {
                        userID,
                        manufacturer,
                        displayIntegrationID}, this.GetClientListForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Translates the framework completion into the GetClientListForUserCompleted event.
        /// </summary>
        private void OnGetClientListForUserOperationCompleted(object arg) {
            // With no subscriber the client list reply is dropped without any notice.
            if ((this.GetClientListForUserCompleted != null)) {
                // Casts the posted object back to the framework's completion arguments.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Passes results, error, cancellation and state through to the operation-specific
                // arguments, with the proxy as sender.
                this.GetClientListForUserCompleted(this, new GetClientListForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchQuotePresentations", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchQuotePresentations(System.Guid UserID, System.Guid GroupID, System.Guid ClientID, out string OutputParameters) {
            // Three Guid values are boxed in order UserID, GroupID, ClientID. Being value types
            // they can never be null, so a caller always sends some value for each identifier.
            object[] results = this.Invoke("GetTouchQuotePresentations", new object[] {
                        UserID,
                        GroupID,
                        ClientID});
            // OutputParameters receives the string from slot 1; this method does no further
            // decoding of it.
            OutputParameters = ((string)(results[1]));
            // The ReturnCodes in slot 0 is what callers should check before using
            // OutputParameters.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Non-blocking start of the presentations request; the returned handle must be passed to
        /// EndGetTouchQuotePresentations to collect the result.
        /// </summary>
        public System.IAsyncResult BeginGetTouchQuotePresentations(System.Guid UserID, System.Guid GroupID, System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            // The argument array mirrors the synchronous call exactly; a mismatch in order would
            // send the identifiers under the wrong parameter names.
            return this.BeginInvoke("GetTouchQuotePresentations", new object[] {
                        UserID,
                        GroupID,
                        ClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Completes a call started by BeginGetTouchQuotePresentations, blocking if the reply has
        /// not arrived yet.
        /// </summary>
        public ReturnCodes EndGetTouchQuotePresentations(System.IAsyncResult asyncResult, out string OutputParameters) {
            // Any exception from the remote call is rethrown here, so OutputParameters stays
            // unassigned when this line throws.
            object[] results = this.EndInvoke(asyncResult);
            // Reads the output string from slot 1, matching the synchronous layout.
            OutputParameters = ((string)(results[1]));
            // Unboxes the return code from slot 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Overload without state; it forwards null, so callers cannot distinguish overlapping
        /// presentation requests in the completion handler.
        /// </summary>
        public void GetTouchQuotePresentationsAsync(System.Guid UserID, System.Guid GroupID, System.Guid ClientID) {
            // Forwards all three identifiers unchanged to the state-taking overload.
            this.GetTouchQuotePresentationsAsync(UserID, GroupID, ClientID, null);
        }
        
        /// <summary>
        /// Event-based entry point; the outcome is reported only through
        /// GetTouchQuotePresentationsCompleted.
        /// </summary>
        public void GetTouchQuotePresentationsAsync(System.Guid UserID, System.Guid GroupID, System.Guid ClientID, object userState) {
            // The presentations callback field is set on first use and reused by every later call
            // on this proxy.
            if ((this.GetTouchQuotePresentationsOperationCompleted == null)) {
                // Binds the callback to the handler that raises
                // GetTouchQuotePresentationsCompleted.
                this.GetTouchQuotePresentationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchQuotePresentationsOperationCompleted);
            }
            // Starts the request with UserID, GroupID and ClientID in declaration order and
            // returns at once; userState comes back in the completion arguments.
            this.InvokeAsync("GetTouchQuotePresentations", new object[] {
                        UserID,
                        GroupID,
                        ClientID}, this.GetTouchQuotePresentationsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once the presentations request has finished, failed or been cancelled.
        /// </summary>
        private void OnGetTouchQuotePresentationsOperationCompleted(object arg) {
            // Without a subscriber the result is discarded, so attach the event before calling
            // GetTouchQuotePresentationsAsync.
            if ((this.GetTouchQuotePresentationsCompleted != null)) {
                // Recovers the framework's completion arguments from the posted object.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Raises the event with the wrapped results; handlers should test Error and
                // Cancelled before reading the presentation data.
                this.GetTouchQuotePresentationsCompleted(this, new GetTouchQuotePresentationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchQuoteUIConfiguration", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchQuoteUIConfiguration(System.Guid UserID, System.Guid ClientID, out string OutputParameters) {
            // Two Guid arguments, UserID then ClientID, are boxed in the order of the method's
            // parameters; the configuration request carries no group identifier.
            object[] results = this.Invoke("GetTouchQuoteUIConfiguration", new object[] {
                        UserID,
                        ClientID});
            // The configuration reply string comes from slot 1 and is returned to the caller as
            // is.
            OutputParameters = ((string)(results[1]));
            // Slot 0 carries the ReturnCodes outcome of the configuration request.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Begins the configuration request; the IAsyncResult must be passed to
        /// EndGetTouchQuoteUIConfiguration.
        /// </summary>
        public System.IAsyncResult BeginGetTouchQuoteUIConfiguration(System.Guid UserID, System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            // Same two-element argument layout as the synchronous method, found by the
            // operation-name string.
            return this.BeginInvoke("GetTouchQuoteUIConfiguration", new object[] {
                        UserID,
                        ClientID}, callback, asyncState);
        }
        
        /// <summary>
        /// Waits for the configuration call to finish and rethrows any failure it met.
        /// </summary>
        public ReturnCodes EndGetTouchQuoteUIConfiguration(System.IAsyncResult asyncResult, out string OutputParameters) {
            // Yields the same results array the blocking Invoke would have returned.
            object[] results = this.EndInvoke(asyncResult);
            // The out string is taken from slot 1 only after EndInvoke succeeds.
            OutputParameters = ((string)(results[1]));
            // Returns the unboxed ReturnCodes from slot 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <summary>
        /// Stateless overload; forwards a null userState.
        /// </summary>
        public void GetTouchQuoteUIConfigurationAsync(System.Guid UserID, System.Guid ClientID) {
            // Passes both identifiers straight through to the state-taking overload.
            this.GetTouchQuoteUIConfigurationAsync(UserID, ClientID, null);
        }
        
        /// <summary>
        /// Event-based configuration request; the result is reported through the completion
        /// callback set up below.
        /// </summary>
        public void GetTouchQuoteUIConfigurationAsync(System.Guid UserID, System.Guid ClientID, object userState) {
            // Creates the configuration callback only when the field is still null, so one
            // delegate serves every later call on this proxy.
            if ((this.GetTouchQuoteUIConfigurationOperationCompleted == null)) {
                // Binds it to OnGetTouchQuoteUIConfigurationOperationCompleted, which receives the
                // framework completion arguments.
                this.GetTouchQuoteUIConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchQuoteUIConfigurationOperationCompleted);
            }
            // Returns immediately after queuing the request with UserID and ClientID. The reply is
            // later posted through the captured synchronization context to the cached callback,
            // along with the given user state.
            this.InvokeAsync("GetTouchQuoteUIConfiguration", new object[] {
                        UserID,
                        ClientID}, this.GetTouchQuoteUIConfigurationOperationCompleted, userState);
        }
    }
}
