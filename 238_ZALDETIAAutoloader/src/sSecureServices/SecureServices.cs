namespace ZALDETIA.Autoloader.sSecureServices {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.5420")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="SecureServicesSoap", Namespace="http://tempuri.org/")]
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback SaveUserContactTypeOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveUsersOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateLineItemDescriptionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdatePlannedShipDatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdatePlannedShipDates1OperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateQuoteToScheduledStatusOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInstallationChargesForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInstallationChargesForQuoteVersionedOperationCompleted;
        
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;
        
        private System.Threading.SendOrPostCallback GetSchedulableHeldItemsForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateSchedulableHeldItemsForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback CompleteAppointmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback CancelAppointmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllTouchTimesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllCenterpointViewsOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateTouchTimeOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteTouchTimeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimeDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllTouchTimeDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateTouchTimeDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback TouchTimeInUseOperationCompleted;
        
        private System.Threading.SendOrPostCallback TouchTimeDataInUseOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimeRelationshipsOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateTouchTimeRelationshipOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteTouchTimeRelationshipsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimePricingOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateTouchTimePricingOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteTouchTimePricingOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllTouchTimeRelationshipsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTemplateInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDataForLocalSyncOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQBMSConnectionTicketForClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback HasTemplatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLoginSynchronizationCategoriesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLoginSynchronizationCategories2OperationCompleted;
        
        private System.Threading.SendOrPostCallback ResetPasswordOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSystemMarginSettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientListForContactInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLocalizationsOperationCompleted;
        
        private System.Threading.SendOrPostCallback QuoteTaskHasAppointmentsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveClientToSalesRepOperationCompleted;
        
        private System.Threading.SendOrPostCallback SumOfLineItemsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForScheduledQuoteTasksOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteTaskSearchResultsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetScheduledTaskQuoteDetailsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetMiscDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTrainingDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback NeedAUsernameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAttributeSignOffDisclaimerOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveAttributeSignOffDisclaimerOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteAttributeSignOffDisclaimerOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSalesTerritoriesForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllCustomerPriceItemsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetMachineNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetShippingMethodNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetShippingZoneNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTwoStepCompanyNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback InitializeVersioningOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTranslatedPrefsGlobalChangesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetBrandVersionFilteringRulesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserQuotePrintHeaderLastUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuotePrintHeadersOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUser2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserClientNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetUserPasswordOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCenterpointDBPasswordOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserMgtDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserSecurityXMLOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetUserSecurityXMLOperationCompleted;
        
        private System.Threading.SendOrPostCallback RemoveUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback RemoveUserToClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback CreateUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback CreateUserClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserMinMaxMarginsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllMessageOfTheDayOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerCultureOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLastMsgOfTheDayUpdatedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientNotesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientNoteTypesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPayTermsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsPayTermsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSalesRepOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsSalesRepOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetShippingBranchesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientExternalClientSearchUpdateTimeStampOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientExternalClientSearchUpdateTimeStamp2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetShippingMethodsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTwoStepCompaniesForClientsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetShippingZonesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetBusinessSegmentsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserBusinessSegmentsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetOrderTypesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSecuritySettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSecuritySettings2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomLineTypesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingListByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeGroupsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeGroupsByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeGroupsByDateObjOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeScheduleOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeScheduleByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeScheduleByDateObjOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetReasonCodesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetResponsibilityCodesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientInstallersOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAccessoryManagementOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomSetupChargesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserCacheOptionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetFaxDataTypeOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllWarrantiesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllWarrantyLengthsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDataSetFromLicensedProcedureOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientDisclaimersForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback AddToEmailQueueOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckUserAccessToResourceSchedulesOperationCompleted;
        
        private System.Threading.SendOrPostCallback CheckUserAvailabilityOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteAppointmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteResourceGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback FillHistoricalServiceTableOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllUsersOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAppointmentCancellationReasonsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAvailableSchedulePercentagesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientInformationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetContactsForResourceGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetHistoricalServiceTableOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemsForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimeDataSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchTimeInfoForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetScheduleInfoForGroupByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSchedulableUsersOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServiceInfoForAppointmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServiceInfoForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServiceQuoteSearchResultsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUnavailableDatesForResourceGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUnavailableDatesForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadAppointmentsForContactsOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadResourceGroupsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveAppointmentOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveAppointmentCancellationReasonsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveResourceGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveTouchTimeInfoForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveUnavailableDatesForResourceGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveUnavailableDatesForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserLastUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserEmailOperationCompleted;

        private System.Threading.SendOrPostCallback GetDealerVendorsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPKVendorsOperationCompleted;

        private System.Threading.SendOrPostCallback LoadWorkflowStatusOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadWorkflowGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback LoadEnvironmentInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllWorkflowsOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveWorkflowOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteWorkflowOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllTasksOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveTaskOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllWorkflowGroupsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetWorkflowGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveWorkflowGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCountTasksWithWorkflowGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCountTasksWithTaskIDOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteWorkflowGroupOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteTaskOperationCompleted;
        
        private System.Threading.SendOrPostCallback FindWorkflowOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveQuoteWFInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteQuoteWFInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllQuoteWFInfosOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteWFInfosForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteTasksForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomProcessQuoteTasksForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomProcessTasksForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInfoVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetNotificationsForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteWFInfoOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveWorkflowUnavailableDatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetWorkflowUnavailableDatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLicenseIDsForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLicenseIDForClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLicensedApplicationsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLicensesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsToLicensesOperationCompleted;
        
        private System.Threading.SendOrPostCallback DealerCallBackNeedsQuestionOperationCompleted;
        
        private System.Threading.SendOrPostCallback DealerCallBackSaveResponseOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetInstallationChargesAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetInstallationChargesAllVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetInstallationCategoriesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetInstallationCategoriesVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback InstallationCategoriesDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveInstallationCategoryListOperationCompleted;
        
        private System.Threading.SendOrPostCallback DeleteInstallationChargesOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveInstallationChargesOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateMachineIDOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsToReportsAssociationSettingOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientTaxCodesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPriceBooksOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteHeaderExpandableFieldsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuoteTemplatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDealerCustomerPaymentTermsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDealerCustomerPaymentTermsListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetExcludeDaysOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDiscountCodesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPreferencesGlobalChangesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPreferencesGlobalChanges2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetPreferencesGlobalChangesTranslationsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetServerTimeStampOperationCompleted;
        
        private System.Threading.SendOrPostCallback FillUserDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllReportsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsToReportsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotions2OperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionsForClientsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionsForClients2OperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionDiscountsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionDiscounts2OperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionsDiscountOverridesForClientsOperationCompleted;

        private System.Threading.SendOrPostCallback GetPromotionsDiscountOverridesForClients2OperationCompleted;

        private System.Threading.SendOrPostCallback GetDiscountsOperationCompleted;

        private System.Threading.SendOrPostCallback GetDiscounts2OperationCompleted;

        private System.Threading.SendOrPostCallback GetUserDiscountsOperationCompleted;

        private System.Threading.SendOrPostCallback GetUserDiscounts2OperationCompleted;

        private System.Threading.SendOrPostCallback GetUserGroupsOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserSimpleOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserAppOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsAliveOperationCompleted;

        private bool useDefaultCredentialsSetExplicitly;

        /// <remarks/>
        public event SaveUserContactTypeCompletedEventHandler SaveUserContactTypeCompleted;
        
        /// <remarks/>
        public event SaveUsersCompletedEventHandler SaveUsersCompleted;
        
        /// <remarks/>
        public event UpdateLineItemDescriptionsCompletedEventHandler UpdateLineItemDescriptionsCompleted;
        
        /// <remarks/>
        public event UpdatePlannedShipDatesCompletedEventHandler UpdatePlannedShipDatesCompleted;
        
        /// <remarks/>
        public event UpdatePlannedShipDates1CompletedEventHandler UpdatePlannedShipDates1Completed;
        
        /// <remarks/>
        public event UpdateQuoteToScheduledStatusCompletedEventHandler UpdateQuoteToScheduledStatusCompleted;
        
        /// <remarks/>
        public event GetLineItemInstallationChargesForQuoteCompletedEventHandler GetLineItemInstallationChargesForQuoteCompleted;
        
        /// <remarks/>
        public event GetLineItemInstallationChargesForQuoteVersionedCompletedEventHandler GetLineItemInstallationChargesForQuoteVersionedCompleted;

        /// <remarks/>
        public event GetSchedulableHeldItemsForQuoteCompletedEventHandler GetSchedulableHeldItemsForQuoteCompleted;
        
        /// <remarks/>
        public event UpdateSchedulableHeldItemsForQuoteCompletedEventHandler UpdateSchedulableHeldItemsForQuoteCompleted;
        
        /// <remarks/>
        public event CompleteAppointmentCompletedEventHandler CompleteAppointmentCompleted;
        
        /// <remarks/>
        public event CancelAppointmentCompletedEventHandler CancelAppointmentCompleted;
        
        /// <remarks/>
        public event GetTouchTimeCompletedEventHandler GetTouchTimeCompleted;
        
        /// <remarks/>
        public event GetAllTouchTimesCompletedEventHandler GetAllTouchTimesCompleted;
        
        /// <remarks/>
        public event GetAllCenterpointViewsCompletedEventHandler GetAllCenterpointViewsCompleted;
        
        /// <remarks/>
        public event UpdateTouchTimeCompletedEventHandler UpdateTouchTimeCompleted;
        
        /// <remarks/>
        public event DeleteTouchTimeCompletedEventHandler DeleteTouchTimeCompleted;
        
        /// <remarks/>
        public event GetTouchTimeDataCompletedEventHandler GetTouchTimeDataCompleted;
        
        /// <remarks/>
        public event GetAllTouchTimeDataCompletedEventHandler GetAllTouchTimeDataCompleted;
        
        /// <remarks/>
        public event UpdateTouchTimeDataCompletedEventHandler UpdateTouchTimeDataCompleted;
        
        /// <remarks/>
        public event TouchTimeInUseCompletedEventHandler TouchTimeInUseCompleted;
        
        /// <remarks/>
        public event TouchTimeDataInUseCompletedEventHandler TouchTimeDataInUseCompleted;
        
        /// <remarks/>
        public event GetTouchTimeRelationshipsCompletedEventHandler GetTouchTimeRelationshipsCompleted;
        
        /// <remarks/>
        public event UpdateTouchTimeRelationshipCompletedEventHandler UpdateTouchTimeRelationshipCompleted;
        
        /// <remarks/>
        public event DeleteTouchTimeRelationshipsCompletedEventHandler DeleteTouchTimeRelationshipsCompleted;
        
        /// <remarks/>
        public event GetTouchTimePricingCompletedEventHandler GetTouchTimePricingCompleted;
        
        /// <remarks/>
        public event UpdateTouchTimePricingCompletedEventHandler UpdateTouchTimePricingCompleted;
        
        /// <remarks/>
        public event DeleteTouchTimePricingCompletedEventHandler DeleteTouchTimePricingCompleted;
        
        /// <remarks/>
        public event GetAllTouchTimeRelationshipsCompletedEventHandler GetAllTouchTimeRelationshipsCompleted;
        
        /// <remarks/>
        public event GetTemplateInfoCompletedEventHandler GetTemplateInfoCompleted;
        
        /// <remarks/>
        public event GetDataForLocalSyncCompletedEventHandler GetDataForLocalSyncCompleted;
        
        /// <remarks/>
        public event GetQBMSConnectionTicketForClientCompletedEventHandler GetQBMSConnectionTicketForClientCompleted;
        
        /// <remarks/>
        public event HasTemplatesCompletedEventHandler HasTemplatesCompleted;
        
        /// <remarks/>
        public event GetLoginSynchronizationCategoriesCompletedEventHandler GetLoginSynchronizationCategoriesCompleted;
        
        /// <remarks/>
        public event GetLoginSynchronizationCategories2CompletedEventHandler GetLoginSynchronizationCategories2Completed;
        
        /// <remarks/>
        public event ResetPasswordCompletedEventHandler ResetPasswordCompleted;
        
        /// <remarks/>
        public event GetSystemMarginSettingsCompletedEventHandler GetSystemMarginSettingsCompleted;
        
        /// <remarks/>
        public event SaveClientCompletedEventHandler SaveClientCompleted;
        
        /// <remarks/>
        public event GetClientListForContactInfoCompletedEventHandler GetClientListForContactInfoCompleted;
        
        /// <remarks/>
        public event GetLocalizationsCompletedEventHandler GetLocalizationsCompleted;
        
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
        public event GetUserQuotePrintHeaderLastUpdateCompletedEventHandler GetUserQuotePrintHeaderLastUpdateCompleted;
        
        /// <remarks/>
        public event GetQuotePrintHeadersCompletedEventHandler GetQuotePrintHeadersCompleted;
        
        /// <remarks/>
        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;
        
        /// <remarks/>
        public event GetClientsForUser2CompletedEventHandler GetClientsForUser2Completed;
        
        /// <remarks/>
        public event GetUserClientNameCompletedEventHandler GetUserClientNameCompleted;
        
        /// <remarks/>
        public event SetUserPasswordCompletedEventHandler SetUserPasswordCompleted;
        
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
        public event CreateUserCompletedEventHandler CreateUserCompleted;
        
        /// <remarks/>
        public event CreateUserClientCompletedEventHandler CreateUserClientCompleted;
        
        /// <remarks/>
        public event GetUserMinMaxMarginsCompletedEventHandler GetUserMinMaxMarginsCompleted;
        
        /// <remarks/>
        public event GetAllMessageOfTheDayCompletedEventHandler GetAllMessageOfTheDayCompleted;
        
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
        public event GetOrderTypesCompletedEventHandler GetOrderTypesCompleted;
        
        /// <remarks/>
        public event GetSecuritySettingsCompletedEventHandler GetSecuritySettingsCompleted;
        
        /// <remarks/>
        public event GetSecuritySettings2CompletedEventHandler GetSecuritySettings2Completed;
        
        /// <remarks/>
        public event GetCustomLineTypesCompletedEventHandler GetCustomLineTypesCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingCompletedEventHandler GetTaxCodeForBillingCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingByDateCompletedEventHandler GetTaxCodeForBillingByDateCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingListCompletedEventHandler GetTaxCodeForBillingListCompleted;
        
        /// <remarks/>
        public event GetTaxCodeForBillingListByDateCompletedEventHandler GetTaxCodeForBillingListByDateCompleted;
        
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
        public event GetScheduleInfoForGroupByDateCompletedEventHandler GetScheduleInfoForGroupByDateCompleted;
        
        /// <remarks/>
        public event GetSchedulableUsersCompletedEventHandler GetSchedulableUsersCompleted;
        
        /// <remarks/>
        public event GetServiceInfoForAppointmentCompletedEventHandler GetServiceInfoForAppointmentCompleted;
        
        /// <remarks/>
        public event GetServiceInfoForQuoteCompletedEventHandler GetServiceInfoForQuoteCompleted;
        
        /// <remarks/>
        public event GetServiceQuoteSearchResultsCompletedEventHandler GetServiceQuoteSearchResultsCompleted;
        
        /// <remarks/>
        public event GetUnavailableDatesForResourceGroupCompletedEventHandler GetUnavailableDatesForResourceGroupCompleted;
        
        /// <remarks/>
        public event GetUnavailableDatesForUserCompletedEventHandler GetUnavailableDatesForUserCompleted;
        
        /// <remarks/>
        public event LoadAppointmentsForContactsCompletedEventHandler LoadAppointmentsForContactsCompleted;
        
        /// <remarks/>
        public event LoadResourceGroupsCompletedEventHandler LoadResourceGroupsCompleted;
        
        /// <remarks/>
        public event SaveAppointmentCompletedEventHandler SaveAppointmentCompleted;
        
        /// <remarks/>
        public event SaveAppointmentCancellationReasonsCompletedEventHandler SaveAppointmentCancellationReasonsCompleted;
        
        /// <remarks/>
        public event SaveResourceGroupCompletedEventHandler SaveResourceGroupCompleted;
        
        /// <remarks/>
        public event SaveTouchTimeInfoForQuoteCompletedEventHandler SaveTouchTimeInfoForQuoteCompleted;
        
        /// <remarks/>
        public event SaveUnavailableDatesForResourceGroupCompletedEventHandler SaveUnavailableDatesForResourceGroupCompleted;
        
        /// <remarks/>
        public event SaveUnavailableDatesForUserCompletedEventHandler SaveUnavailableDatesForUserCompleted;
        
        /// <remarks/>
        public event GetUserCompletedEventHandler GetUserCompleted;
        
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
        public event GetDiscounts2CompletedEventHandler GetDiscounts2Completed;

        /// <remarks/>
        public event GetUserDiscountsCompletedEventHandler GetUserDiscountsCompleted;

        /// <remarks/>
        public event GetUserDiscounts2CompletedEventHandler GetUserDiscounts2Completed;

        /// <remarks/>
        public event GetUserGroupsCompletedEventHandler GetUserGroupsCompleted;
        
        /// <remarks/>
        public event AuthenticateUserSimpleCompletedEventHandler AuthenticateUserSimpleCompleted;
        
        /// <remarks/>
        public event AuthenticateUserAppCompletedEventHandler AuthenticateUserAppCompleted;
        
        /// <remarks/>
        public event AuthenticateUserCompletedEventHandler AuthenticateUserCompleted;
        
        /// <remarks/>
        public event IsAliveCompletedEventHandler IsAliveCompleted;
    }
}
