namespace ZALDETIA.RemoteDataAccess.sParadigmPlus
{
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2558.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="SecureServicesSoap", Namespace="http://tempuri.org/")]
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private WeltaRia.WebCommon.SessionToken m_oSession;
        private string m_sSessionID;
        
        private System.Threading.SendOrPostCallback GetProductTreeNodeOverlayImagesOperationCompleted;
        
        private System.Threading.SendOrPostCallback RemoveLockOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientListForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchQuotePresentationsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTouchQuoteUIConfigurationOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLeadTimeCodesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTableSynchronizationDataOperationCompleted;
        
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;
        
        private System.Threading.SendOrPostCallback GetUsersToTwoStepCompaniesOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback SaveUserContactTypeOperationCompleted;
        
        private System.Threading.SendOrPostCallback SaveUsersOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateLineItemDescriptionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdatePlannedShipDatesOperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdatePlannedShipDates1OperationCompleted;
        
        private System.Threading.SendOrPostCallback UpdateQuoteToScheduledStatusOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInstallationChargesForQuoteOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetLineItemInstallationChargesForQuoteVersionedOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetAllLocalizationsOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetCentralizedProductFilterRuleVersionsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserQuotePrintHeaderLastUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetQuotePrintHeadersOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetGlobalSettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllPricingProfilesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetProductTreeOverlayImageToFilePathsOperationCompleted;
        
        private System.Threading.SendOrPostCallback AddLockOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserDiscountsVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserGroupsVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserGroupsOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserSimple2OperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserSimple3OperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserSimpleOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserAppOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback IsAliveOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUser2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsForUserVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserClientNameOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCenterpointDBPasswordOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetClientsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserMgtDataOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserSecurityXMLOperationCompleted;
        
        private System.Threading.SendOrPostCallback SetUserSecurityXMLOperationCompleted;
        
        private System.Threading.SendOrPostCallback RemoveUserOperationCompleted;
        
        private System.Threading.SendOrPostCallback RemoveUserToClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback CreateUserClientOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserMinMaxMarginsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetAllMessageOfTheDayOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetMessageOfTheDayToApplicationsOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetUserBusinessSegmentsVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetOrderTypesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSecuritySettingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetSecuritySettings2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomLineTypesOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetCustomLineTypesVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingListOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodeForBillingListByDateOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetTaxCodesForClientVersionedOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback KeyExchangeOperationCompleted;
        
        private System.Threading.SendOrPostCallback AuthenticateUserAppVersionedOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetNotificationsCountForUserOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback FillUserDataVersionedOperationCompleted;
        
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
        
        private System.Threading.SendOrPostCallback GetDiscountsVersionedOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetDiscounts2OperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserDiscountsOperationCompleted;
        
        private System.Threading.SendOrPostCallback GetUserDiscounts2OperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        public SecureServices(WeltaRia.WebCommon.SessionToken session, string sessionID) 
        {
            this.Url = global::ZALDETIA.RemoteDataAccess.Properties.Settings.Default.RemoteDataAccess_sParadigmPlus_SecureServices;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
            SetSessionCookie(session, sessionID);
        }

        public void SetSessionCookie(WeltaRia.WebCommon.SessionToken session, string sessionID)
        {
            m_oSession = session;
            m_sSessionID = sessionID;

        }

        protected override System.Net.WebRequest GetWebRequest(System.Uri uri)
        {
            System.Net.WebRequest req = base.GetWebRequest(uri);
            if ((object)m_oSession != null)
            {
                req.Headers.Add("FENMEROSessionID", m_oSession.FENMEROSessionCookie);
                req.Headers.Add("SessionID", m_sSessionID);
            }
            return req;
        }

        public SecureServices() {
            this.Url = "http://quotehost.example/QuoteWebServices/SecureServices.asmx";
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public ZALDETIASoapHeader ZALDETIASoapHeaderValue {
            get {
                return this.zaldeTiaSoapHeaderValueField;
            }
            set {
                this.zaldeTiaSoapHeaderValueField = value;
            }
        }
        
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }

        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public event GetProductTreeNodeOverlayImagesCompletedEventHandler GetProductTreeNodeOverlayImagesCompleted;
        
        public event RemoveLockCompletedEventHandler RemoveLockCompleted;
        
        public event GetClientListForUserCompletedEventHandler GetClientListForUserCompleted;
        
        public event GetTouchQuotePresentationsCompletedEventHandler GetTouchQuotePresentationsCompleted;
        
        public event GetTouchQuoteUIConfigurationCompletedEventHandler GetTouchQuoteUIConfigurationCompleted;
        
        public event GetLeadTimeCodesCompletedEventHandler GetLeadTimeCodesCompleted;
        
        public event GetTableSynchronizationDataCompletedEventHandler GetTableSynchronizationDataCompleted;
        
        public event GetUsersToTwoStepCompaniesCompletedEventHandler GetUsersToTwoStepCompaniesCompleted;
        
        public event GetTouchTimeInfoForQuoteCompletedEventHandler GetTouchTimeInfoForQuoteCompleted;
        
        public event GetScheduleInfoForGroupByDateCompletedEventHandler GetScheduleInfoForGroupByDateCompleted;
        
        public event GetSchedulableUsersCompletedEventHandler GetSchedulableUsersCompleted;
        
        public event GetServiceInfoForAppointmentCompletedEventHandler GetServiceInfoForAppointmentCompleted;
        
        public event GetServiceInfoForQuoteCompletedEventHandler GetServiceInfoForQuoteCompleted;
        
        public event GetServiceQuoteSearchResultsCompletedEventHandler GetServiceQuoteSearchResultsCompleted;
        
        public event GetUnavailableDatesForResourceGroupCompletedEventHandler GetUnavailableDatesForResourceGroupCompleted;
        
        public event GetUnavailableDatesForUserCompletedEventHandler GetUnavailableDatesForUserCompleted;
        
        public event LoadAppointmentsForContactsCompletedEventHandler LoadAppointmentsForContactsCompleted;
        
        public event LoadResourceGroupsCompletedEventHandler LoadResourceGroupsCompleted;
        
        public event SaveAppointmentCompletedEventHandler SaveAppointmentCompleted;
        
        public event SaveAppointmentCancellationReasonsCompletedEventHandler SaveAppointmentCancellationReasonsCompleted;
        
        public event SaveResourceGroupCompletedEventHandler SaveResourceGroupCompleted;
        
        public event SaveTouchTimeInfoForQuoteCompletedEventHandler SaveTouchTimeInfoForQuoteCompleted;
        
        public event SaveUnavailableDatesForResourceGroupCompletedEventHandler SaveUnavailableDatesForResourceGroupCompleted;
        
        public event SaveUnavailableDatesForUserCompletedEventHandler SaveUnavailableDatesForUserCompleted;
        
        public event SaveUserContactTypeCompletedEventHandler SaveUserContactTypeCompleted;
        
        public event SaveUsersCompletedEventHandler SaveUsersCompleted;
        
        public event UpdateLineItemDescriptionsCompletedEventHandler UpdateLineItemDescriptionsCompleted;
        
        public event UpdatePlannedShipDatesCompletedEventHandler UpdatePlannedShipDatesCompleted;
        
        public event UpdatePlannedShipDates1CompletedEventHandler UpdatePlannedShipDates1Completed;
        
        public event UpdateQuoteToScheduledStatusCompletedEventHandler UpdateQuoteToScheduledStatusCompleted;
        
        public event GetLineItemInstallationChargesForQuoteCompletedEventHandler GetLineItemInstallationChargesForQuoteCompleted;
        
        public event GetLineItemInstallationChargesForQuoteVersionedCompletedEventHandler GetLineItemInstallationChargesForQuoteVersionedCompleted;
        
        public event GetSchedulableHeldItemsForQuoteCompletedEventHandler GetSchedulableHeldItemsForQuoteCompleted;
        
        public event UpdateSchedulableHeldItemsForQuoteCompletedEventHandler UpdateSchedulableHeldItemsForQuoteCompleted;
        
        public event CompleteAppointmentCompletedEventHandler CompleteAppointmentCompleted;
        
        public event CancelAppointmentCompletedEventHandler CancelAppointmentCompleted;
        
        public event GetTouchTimeCompletedEventHandler GetTouchTimeCompleted;
        
        public event GetAllTouchTimesCompletedEventHandler GetAllTouchTimesCompleted;
        
        public event GetAllCenterpointViewsCompletedEventHandler GetAllCenterpointViewsCompleted;
        
        public event UpdateTouchTimeCompletedEventHandler UpdateTouchTimeCompleted;
        
        public event DeleteTouchTimeCompletedEventHandler DeleteTouchTimeCompleted;
        
        public event GetTouchTimeDataCompletedEventHandler GetTouchTimeDataCompleted;
        
        public event GetAllTouchTimeDataCompletedEventHandler GetAllTouchTimeDataCompleted;
        
        public event UpdateTouchTimeDataCompletedEventHandler UpdateTouchTimeDataCompleted;
        
        public event TouchTimeInUseCompletedEventHandler TouchTimeInUseCompleted;
        
        public event TouchTimeDataInUseCompletedEventHandler TouchTimeDataInUseCompleted;
        
        public event GetTouchTimeRelationshipsCompletedEventHandler GetTouchTimeRelationshipsCompleted;
        
        public event UpdateTouchTimeRelationshipCompletedEventHandler UpdateTouchTimeRelationshipCompleted;
        
        public event DeleteTouchTimeRelationshipsCompletedEventHandler DeleteTouchTimeRelationshipsCompleted;
        
        public event GetTouchTimePricingCompletedEventHandler GetTouchTimePricingCompleted;
        
        public event UpdateTouchTimePricingCompletedEventHandler UpdateTouchTimePricingCompleted;
        
        public event DeleteTouchTimePricingCompletedEventHandler DeleteTouchTimePricingCompleted;
        
        public event GetAllTouchTimeRelationshipsCompletedEventHandler GetAllTouchTimeRelationshipsCompleted;
        
        public event GetTemplateInfoCompletedEventHandler GetTemplateInfoCompleted;
    }
}
