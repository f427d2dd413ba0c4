#pragma warning disable 1591

namespace ZALDETIA.AutoloaderLib.sSecureServices {
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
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

        /// <remarks/>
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
        public event GetProductTreeNodeOverlayImagesCompletedEventHandler GetProductTreeNodeOverlayImagesCompleted;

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
        public event GetTouchTimeInfoForQuoteCompletedEventHandler GetTouchTimeInfoForQuoteCompleted;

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
        public event GetUserDiscountsVersionedCompletedEventHandler GetUserDiscountsVersionedCompleted;

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RemoveLock", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes RemoveLock(int lockID) {
            // Invoke sends the request and blocks the calling thread until the response arrives or
            // an exception is raised. The string "RemoveLock" must match this method's own name,
            // because the base class finds the SOAP action and namespaces by that name from the
            // attribute above. With wrapped literal style, the name lockID becomes the XML element
            // name, so renaming the parameter changes the message the server receives.
            object[] results = this.Invoke("RemoveLock", new object[] {
                        lockID});
            // The response has no out parameters, so the array holds only the return value at
            // index 0. The cast to ReturnCodes throws if the deserialized value is of another
            // type, and a null in that slot would also fail to unbox.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void RemoveLockAsync(int lockID) {
            // Forwards with a null userState. The caller then has no token to tell overlapping
            // RemoveLock calls apart in the completed handler, and none to pass to CancelAsync.
            this.RemoveLockAsync(lockID, null);
        }
        
        /// <remarks/>
        public void RemoveLockAsync(int lockID, object userState) {
            // The callback field is null until the first asynchronous RemoveLock call on this
            // client instance. Every later call reuses the same delegate instead of allocating a
            // new one.
            if ((this.RemoveLockOperationCompleted == null)) {
                // The delegate targets OnRemoveLockOperationCompleted. The base class runs it
                // through the SynchronizationContext captured when InvokeAsync starts, so in a UI
                // application the completion arrives on the thread that started the call.
                this.RemoveLockOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveLockOperationCompleted);
            }
            // InvokeAsync returns at once, before any network work completes. The argument array
            // must match the order and count of RemoveLock's parameters, because it is serialized
            // against that method's SOAP metadata. userState passes through unchanged and comes
            // back in the completed arguments.
            this.InvokeAsync("RemoveLock", new object[] {
                        lockID}, this.RemoveLockOperationCompleted, userState);
        }
        
        /// <summary>
        /// SendOrPostCallback fixes this signature to a single object parameter. That is why the
        /// real InvokeCompletedEventArgs arrives boxed as object and is cast below.
        /// </summary>
        private void OnRemoveLockOperationCompleted(object arg) {
            // If nothing is subscribed to RemoveLockCompleted, the outcome is dropped, including
            // any Error from the call. A caller that must observe failures has to attach a handler
            // before calling RemoveLockAsync.
            if ((this.RemoveLockCompleted != null)) {
                // The cast relies on the base class posting InvokeCompletedEventArgs to this
                // callback. Any other object passed here would throw InvalidCastException.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are copied into a
                // RemoveLockCompletedEventArgs, with this client as sender. Handlers should check
                // Error and Cancelled before reading a result, since a failed or cancelled call
                // carries no valid response.
                this.RemoveLockCompleted(this, new RemoveLockCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
                /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientListForUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientListForUser(System.Guid userID, bool manufacturer, bool displayIntegrationID, out string outputParams) {
            // The three values are matched by position to userID, manufacturer and
            // displayIntegrationID, so reordering the array would silently swap the two bools.
            // outputParams is not sent, because out parameters appear only in the response.
            object[] results = this.Invoke("GetClientListForUser", new object[] {
                        userID,
                        manufacturer,
                        displayIntegrationID});
            // Index 1 holds the first out parameter of the response. For a two-element result
            // array such as { a ReturnCodes value, a string }, the string lands in outputParams; a
            // null string there is assigned without error.
            outputParams = ((string)(results[1]));
            // Status and payload come back from one round trip. The code at index 0 is returned,
            // and the string has already been placed in the out parameter.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientListForUserAsync(System.Guid userID, bool manufacturer, bool displayIntegrationID) {
            // Uses the same null-userState forwarding as RemoveLockAsync. The out string has no
            // place in an asynchronous signature and reaches the caller only through the completed
            // event arguments.
            this.GetClientListForUserAsync(userID, manufacturer, displayIntegrationID, null);
        }
        
        /// <remarks/>
        public void GetClientListForUserAsync(System.Guid userID, bool manufacturer, bool displayIntegrationID, object userState) {
            // Each operation keeps its own cached callback field, so completions of different
            // operations are routed to different handlers. This field is filled on the first
            // GetClientListForUserAsync call.
            if ((this.GetClientListForUserOperationCompleted == null)) {
                // Binds the cached delegate to OnGetClientListForUserOperationCompleted on this
                // instance, so the event is raised on the same client that started the call.
                this.GetClientListForUserOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientListForUserOperationCompleted);
            }
            // The arguments go in the same order as in the blocking call, so both forms produce
            // the same request body. Only the response handling differs.
            this.InvokeAsync("GetClientListForUser", new object[] {
                        userID,
                        manufacturer,
                        displayIntegrationID}, this.GetClientListForUserOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs once per finished GetClientListForUserAsync call, through the captured
        /// synchronization context.
        /// </summary>
        private void OnGetClientListForUserOperationCompleted(object arg) {
            // Without a subscriber, the returned string and any error are discarded.
            if ((this.GetClientListForUserCompleted != null)) {
                // Unwraps the base completion data, which holds the response array in the same
                // layout the blocking method reads: code first, string second.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The typed args get the whole Results array rather than single values. Reading
                // the code and string from it is left to GetClientListForUserCompletedEventArgs.
                this.GetClientListForUserCompleted(this, new GetClientListForUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

                /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchQuotePresentations", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchQuotePresentations(System.Guid UserID, System.Guid GroupID, System.Guid ClientID, out string OutputParameters) {
            // The capitalised names UserID, GroupID and ClientID become element names in the
            // wrapped request. XML is case-sensitive, so this casing must stay as it is even
            // though GetClientListForUser uses userID.
            object[] results = this.Invoke("GetTouchQuotePresentations", new object[] {
                        UserID,
                        GroupID,
                        ClientID});
            // OutputParameters receives index 1 of the response, the operation's only out value.
            // The caller's variable is written even when the return code signals a failure, so its
            // content should be judged together with that code.
            OutputParameters = ((string)(results[1]));
            // Index 0 is cast to ReturnCodes. An unexpected type in that slot throws here, after
            // OutputParameters has already been assigned.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchQuotePresentationsAsync(System.Guid UserID, System.Guid GroupID, System.Guid ClientID) {
            // Passes a null userState, so overlapping presentation requests cannot be told apart
            // by state in GetTouchQuotePresentationsCompleted.
            this.GetTouchQuotePresentationsAsync(UserID, GroupID, ClientID, null);
        }
        
        /// <remarks/>
        public void GetTouchQuotePresentationsAsync(System.Guid UserID, System.Guid GroupID, System.Guid ClientID, object userState) {
            // The first call creates the callback and later calls reuse it. This check is the only
            // place where the field is set in this file.
            if ((this.GetTouchQuotePresentationsOperationCompleted == null)) {
                // Wires completion to OnGetTouchQuotePresentationsOperationCompleted.
                this.GetTouchQuotePresentationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchQuotePresentationsOperationCompleted);
            }
            // Sends the three Guids in signature order. userState, when given, is handed back in
            // the event arguments and can be used with CancelAsync to cancel this call.
            this.InvokeAsync("GetTouchQuotePresentations", new object[] {
                        UserID,
                        GroupID,
                        ClientID}, this.GetTouchQuotePresentationsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Callback for GetTouchQuotePresentationsAsync, with the same shape as the other
        /// completion methods here.
        /// </summary>
        private void OnGetTouchQuotePresentationsOperationCompleted(object arg) {
            // No subscriber means the result and any exception are lost without notice.
            if ((this.GetTouchQuotePresentationsCompleted != null)) {
                // Casts the posted object back to the base completion data.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Raises the event with this client as sender. Handlers should read Error and
                // Cancelled first.
                this.GetTouchQuotePresentationsCompleted(this, new GetTouchQuotePresentationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchQuoteUIConfiguration", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchQuoteUIConfiguration(System.Guid UserID, System.Guid ClientID, out string OutputParameters) {
            // Sends two Guids, UserID and ClientID, in that order. XmlSerializer writes each Guid
            // in its standard hyphenated text form.
            object[] results = this.Invoke("GetTouchQuoteUIConfiguration", new object[] {
                        UserID,
                        ClientID});
            // The configuration comes back as a string in index 1 and is handed to the caller
            // unparsed. Interpreting it is up to the code that calls this method.
            OutputParameters = ((string)(results[1]));
            // Returns the status code from index 0. Its cast throws if the service answers with a
            // value that does not deserialize as ReturnCodes.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchQuoteUIConfigurationAsync(System.Guid UserID, System.Guid ClientID) {
            // Forwards to the overload below with a null userState.
            this.GetTouchQuoteUIConfigurationAsync(UserID, ClientID, null);
        }
        
        /// <remarks/>
        public void GetTouchQuoteUIConfigurationAsync(System.Guid UserID, System.Guid ClientID, object userState) {
            // Creates the per-operation callback only when it is still null, so repeated calls
            // allocate nothing new.
            if ((this.GetTouchQuoteUIConfigurationOperationCompleted == null)) {
                // Points the callback at OnGetTouchQuoteUIConfigurationOperationCompleted.
                this.GetTouchQuoteUIConfigurationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchQuoteUIConfigurationOperationCompleted);
            }
            // Starts the request without blocking. The outcome is reported only through
            // GetTouchQuoteUIConfigurationCompleted.
            this.InvokeAsync("GetTouchQuoteUIConfiguration", new object[] {
                        UserID,
                        ClientID}, this.GetTouchQuoteUIConfigurationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion callback for GetTouchQuoteUIConfigurationAsync, run on the context captured
        /// at the start of the call.
        /// </summary>
        private void OnGetTouchQuoteUIConfigurationOperationCompleted(object arg) {
            // Skips all work when no handler is attached, and any failure then goes unnoticed.
            if ((this.GetTouchQuoteUIConfigurationCompleted != null)) {
                // Turns the boxed argument back into the base completion data.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // The configuration string reaches the handler inside Results, next to the return
                // code.
                this.GetTouchQuoteUIConfigurationCompleted(this, new GetTouchQuoteUIConfigurationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLeadTimeCodes", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetLeadTimeCodes(string serializedInput, out string serializedOutput) {
            // Takes one opaque string and returns another. This method never inspects
            // serializedInput, so its format is fixed entirely by whoever builds it and by the
            // service.
            object[] results = this.Invoke("GetLeadTimeCodes", new object[] {
                        serializedInput});
            // serializedOutput is taken from index 1 without any check. Decoding it is the
            // caller's job.
            serializedOutput = ((string)(results[1]));
            // Index 0 is the status code. The caller gets it together with serializedOutput from
            // the single response.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetLeadTimeCodesAsync(string serializedInput) {
            // Forwards with a null userState.
            this.GetLeadTimeCodesAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetLeadTimeCodesAsync(string serializedInput, object userState) {
            // The callback field for this operation is created on the first asynchronous call and
            // kept for the life of the client.
            if ((this.GetLeadTimeCodesOperationCompleted == null)) {
                // Binds completion to OnGetLeadTimeCodesOperationCompleted.
                this.GetLeadTimeCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetLeadTimeCodesOperationCompleted);
            }
            // Sends the single serialized string. The reply string arrives later inside the
            // completed event arguments.
            this.InvokeAsync("GetLeadTimeCodes", new object[] {
                        serializedInput}, this.GetLeadTimeCodesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Callback run when an asynchronous GetLeadTimeCodes call finishes, fails or is cancelled.
        /// </summary>
        private void OnGetLeadTimeCodesOperationCompleted(object arg) {
            // If GetLeadTimeCodesCompleted has no handler, the reply is thrown away.
            if ((this.GetLeadTimeCodesCompleted != null)) {
                // Recovers InvokeCompletedEventArgs from the object parameter.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Passes the full completion data to GetLeadTimeCodesCompletedEventArgs with this
                // client as sender.
                this.GetLeadTimeCodesCompleted(this, new GetLeadTimeCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTableSynchronizationData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTableSynchronizationData(string serializedInput, out string serializedOutput) {
            // Follows the same one-string-in, one-string-out pattern as GetLeadTimeCodes. The
            // request content is passed through unexamined.
            object[] results = this.Invoke("GetTableSynchronizationData", new object[] {
                        serializedInput});
            // The synchronization payload comes back in index 1 and is handed over unchanged.
            serializedOutput = ((string)(results[1]));
            // Returns the status code in index 0.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTableSynchronizationDataAsync(string serializedInput) {
            // Forwards with a null userState, so CancelAsync cannot single out this call by state.
            this.GetTableSynchronizationDataAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void GetTableSynchronizationDataAsync(string serializedInput, object userState) {
            // Lazily creates and caches the completion delegate for this operation.
            if ((this.GetTableSynchronizationDataOperationCompleted == null)) {
                // Completion goes to OnGetTableSynchronizationDataOperationCompleted.
                this.GetTableSynchronizationDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTableSynchronizationDataOperationCompleted);
            }
            // Queues the request and returns at once. The synchronization data is reported only
            // through the completed event.
            this.InvokeAsync("GetTableSynchronizationData", new object[] {
                        serializedInput}, this.GetTableSynchronizationDataOperationCompleted, userState);
        }
        
        /// <summary>
        /// Callback invoked after an asynchronous GetTableSynchronizationData call ends.
        /// </summary>
        private void OnGetTableSynchronizationDataOperationCompleted(object arg) {
            // With no subscriber, both the data and any error are dropped.
            if ((this.GetTableSynchronizationDataCompleted != null)) {
                // Casts the posted completion data.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Raises GetTableSynchronizationDataCompleted. Handlers should check Error and
                // Cancelled before using the returned payload.
                this.GetTableSynchronizationDataCompleted(this, new GetTableSynchronizationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetScheduleInfoForGroupByDate", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetScheduleInfoForGroupByDate(ref string XML, System.DateTime dtDate, int iResourceGroupID) {
            // XML is a ref parameter, so its current value is sent in the request, and dtDate and
            // iResourceGroupID follow in that order. How the date is read across time zones
            // depends on its DateTimeKind, because XmlSerializer writes Local values with an
            // offset and Unspecified values without one.
            object[] results = this.Invoke("GetScheduleInfoForGroupByDate", new object[] {
                        XML,
                        dtDate,
                        iResourceGroupID});
            // Overwrites the caller's variable with index 1 of the response, so the text passed in
            // is lost after the call. If the service returns null, the caller's XML becomes null.
            XML = ((string)(results[1]));
            // Returns the status code from index 0. By this point XML has already been replaced.
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetScheduleInfoForGroupByDateAsync(string XML, System.DateTime dtDate, int iResourceGroupID) {
            // The asynchronous form takes XML by value, because an asynchronous call cannot write
            // back into the caller's variable. It forwards with a null userState, and the updated
            // XML can only come back through the completed event data.
            this.GetScheduleInfoForGroupByDateAsync(XML, dtDate, iResourceGroupID, null);
        }
    }
}

#pragma warning restore 1591
