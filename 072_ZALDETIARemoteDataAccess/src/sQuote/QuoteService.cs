namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="QuoteServiceSoap", Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(WELLERIAWebServicesCommonBinarySerialization))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(WELLERIABinarySerialization))]
    public partial class QuoteService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        private WeltaRia.WebCommon.SessionToken m_oSession;
        private string m_sSessionID;
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;
        private System.Threading.SendOrPostCallback FindQuoteByDesignNameOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuoteStatusOperationCompleted;
        private System.Threading.SendOrPostCallback LoadEDIStringOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllOtherReorderLinesForLineItemMasterOperationCompleted;
        private System.Threading.SendOrPostCallback SaveTemplateOperationCompleted;
        private System.Threading.SendOrPostCallback GetTemplateByIDOperationCompleted;
        private System.Threading.SendOrPostCallback GetTemplateByQuoteIDOperationCompleted;
        private System.Threading.SendOrPostCallback GetClientSearchResultsOperationCompleted;
        private System.Threading.SendOrPostCallback SaveFavoriteOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllUserFavoritesOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserFavoriteOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserFavoriteCountOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteFavoriteOperationCompleted;
        private System.Threading.SendOrPostCallback IsFavoriteNameUniqueOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserSyncFavoritesOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateQuoteDealerIntegrationFlag2OperationCompleted;
        private System.Threading.SendOrPostCallback GetBaseCampDealerIntegrationStrayInfoOperationCompleted;
        private System.Threading.SendOrPostCallback RetrievePPDBBackendInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllABTestsOperationCompleted;
        private System.Threading.SendOrPostCallback LoadTouchQuoteForWindowsQuotesToDownloadOperationCompleted;
        private System.Threading.SendOrPostCallback GetUpdatePKResultsForQuoteOperationCompleted;
        private System.Threading.SendOrPostCallback ModifyUpdatePKResultsOperationCompleted;
        private System.Threading.SendOrPostCallback GetCurrentPKVersionForBrandsOperationCompleted;
        private System.Threading.SendOrPostCallback GetPKTypeOperationCompleted;
        private System.Threading.SendOrPostCallback SaveSKUFilteringInformationOperationCompleted;
        private System.Threading.SendOrPostCallback FindProductBuilderSKURecordsOperationCompleted;
        private System.Threading.SendOrPostCallback GetTouchTimeComponentRelationshipsOperationCompleted;
        private System.Threading.SendOrPostCallback SaveFaxQueueDataOperationCompleted;
        private System.Threading.SendOrPostCallback GetFaxQueueForDisplayOperationCompleted;
        private System.Threading.SendOrPostCallback PreChunkFaxQueueDataOperationCompleted;
        private System.Threading.SendOrPostCallback GetFaxQueueDataWithoutFaxDataOperationCompleted;
        private System.Threading.SendOrPostCallback SendReportEmailOperationCompleted;
        private System.Threading.SendOrPostCallback SendEmailMessageOperationCompleted;
        private System.Threading.SendOrPostCallback GetClientGroupsIntegrationOperationCompleted;
        private System.Threading.SendOrPostCallback GetLockUserNameAndTimeOperationCompleted;
        private System.Threading.SendOrPostCallback GetUsersAssociatedWithOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllPOLineItemStatusIDsForQuoteOperationCompleted;
        private System.Threading.SendOrPostCallback DoAdvanceSearchBinaryOperationCompleted;
        private System.Threading.SendOrPostCallback DoAdvanceSearchBinary2OperationCompleted;
        private System.Threading.SendOrPostCallback DoAdvanceSearchWithParamsOperationCompleted;
        private System.Threading.SendOrPostCallback DoAdvanceSearchOperationCompleted;
        private System.Threading.SendOrPostCallback GetApplicationVersionOperationCompleted;
        private System.Threading.SendOrPostCallback SendUploadQuoteLoggingInfoOperationCompleted;
        private System.Threading.SendOrPostCallback IsQuoteLockedOperationCompleted;
        private System.Threading.SendOrPostCallback AddToImportQueueOperationCompleted;
        private System.Threading.SendOrPostCallback ImportLineItemOperationCompleted;
        private System.Threading.SendOrPostCallback SaveQuotePaymentOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotePaymentsToRefundOperationCompleted;
        private System.Threading.SendOrPostCallback SetQuoteStatusOperationCompleted;
        private System.Threading.SendOrPostCallback AddToRestoreQuoteQueueOperationCompleted;
        private System.Threading.SendOrPostCallback GetArchivedQuoteNumberOperationCompleted;
        private System.Threading.SendOrPostCallback SaveLineLevelInstallationChargesOperationCompleted;
        private System.Threading.SendOrPostCallback SaveQuoteNotesOperationCompleted;
        private System.Threading.SendOrPostCallback GetResourceSchedulingSearchResultInfoForQuoteOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuoteNotesForQuotesOperationCompleted;
        private System.Threading.SendOrPostCallback GetNextChildQuoteNumberOperationCompleted;
        private System.Threading.SendOrPostCallback GetNextQuotenumberOperationCompleted;
        private System.Threading.SendOrPostCallback GetPreparedByUsernameOperationCompleted;
        private System.Threading.SendOrPostCallback GetDXFForLineItemOperationCompleted;
        private System.Threading.SendOrPostCallback FindQuoteForWarrantyInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllLinesForWarrantyInfoOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateTerminalServerLoginFlagOperationCompleted;
        private System.Threading.SendOrPostCallback CheckProcessQueueOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClientsOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients2OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients3OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients4OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients5OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients6OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients7OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllClients8OperationCompleted;
        private System.Threading.SendOrPostCallback GetUsersToClientsOperationCompleted;
        private System.Threading.SendOrPostCallback GetParentClientsOperationCompleted;
        private System.Threading.SendOrPostCallback GetChildClientsOperationCompleted;
        private System.Threading.SendOrPostCallback GetClientIDsForIntegrationIDOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllPKTestGroupsOperationCompleted;
        private System.Threading.SendOrPostCallback GetPKTestGroupByNameOperationCompleted;
        private System.Threading.SendOrPostCallback GetPKTestGroupOperationCompleted;
        private System.Threading.SendOrPostCallback PKGroupExistsOperationCompleted;
        private System.Threading.SendOrPostCallback PKGroupExistsByNameOperationCompleted;
        private System.Threading.SendOrPostCallback PKTestExistsOperationCompleted;
        private System.Threading.SendOrPostCallback GetClientIDFromPKGroupOperationCompleted;
        private System.Threading.SendOrPostCallback PKTestExistsByNameOperationCompleted;
        private System.Threading.SendOrPostCallback AddPKTestGroupOperationCompleted;
        private System.Threading.SendOrPostCallback DeletePKTestGroupOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllPKTestsLimitedInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllPKTestsOperationCompleted;
        private System.Threading.SendOrPostCallback GetPKTestByNameOperationCompleted;
        private System.Threading.SendOrPostCallback GetPKTestOperationCompleted;
        private System.Threading.SendOrPostCallback GetNomenclatureTestResultDataOperationCompleted;
        private System.Threading.SendOrPostCallback DeletePKTestOperationCompleted;
        private System.Threading.SendOrPostCallback MovePKTestOperationCompleted;
        private System.Threading.SendOrPostCallback AddPKTestOperationCompleted;
        private System.Threading.SendOrPostCallback PerformContactSearchOperationCompleted;
        private System.Threading.SendOrPostCallback PerformContactSearch2OperationCompleted;
        private System.Threading.SendOrPostCallback GetContactOperationCompleted;
        private System.Threading.SendOrPostCallback AddContactOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteContactOperationCompleted;
        private System.Threading.SendOrPostCallback GetContactLastUpdatedOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeIntegrationQuotePackageOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeIntegrationQuotePackage2OperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotesForUserByDealerFlagOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateQuoteDealerIntegrationFlagOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateQuotesDealerIntegrationFlagsOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateQuoteErrorStatusAndMessageOperationCompleted;
        private System.Threading.SendOrPostCallback GetCompressedIntegrationQuotePackageOperationCompleted;
        private System.Threading.SendOrPostCallback GetLineItemHistoryLineNumbersOperationCompleted;
        private System.Threading.SendOrPostCallback LoadLineItemMasterHistoryOperationCompleted;
        private System.Threading.SendOrPostCallback LoadLineItemHistoryOperationCompleted;
        private System.Threading.SendOrPostCallback LoadQuoteHistoryOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateChildQuoteFlagOperationCompleted;
        private System.Threading.SendOrPostCallback DuplicatePONumberOperationCompleted;
        private System.Threading.SendOrPostCallback WillQuoteExceedClientCreditLimitOperationCompleted;
        private System.Threading.SendOrPostCallback ValidateLineItemMasterIDsOperationCompleted;
        private System.Threading.SendOrPostCallback SaveUserPricingPreferencesOperationCompleted;
        private System.Threading.SendOrPostCallback SaveUserDiscountCodesOperationCompleted;
        private System.Threading.SendOrPostCallback CompressedQuoteBook3OperationCompleted;
        private System.Threading.SendOrPostCallback ObtainStockUnitUnitConfigurationOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeUnitConfigurationHashCodesOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeUnitDrawingHashCodesOperationCompleted;
        private System.Threading.SendOrPostCallback IsClientOnCreditHoldOperationCompleted;
        private System.Threading.SendOrPostCallback GetPOOrderDateOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotesNotIntegratedForUserOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotesNotIntegratedForClientOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotesNotIntegratedForUserInclCertifiedOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuotesNotIntegratedForClientInclCertifiedOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateProjectNameOperationCompleted;
        private System.Threading.SendOrPostCallback LoadProjectQuestionsConfigOperationCompleted;
        private System.Threading.SendOrPostCallback AddOrSaveProjectOperationCompleted;
        private System.Threading.SendOrPostCallback LoadProjectOperationCompleted;
        private System.Threading.SendOrPostCallback GetProjectLastServerUpdateAndHashcodeOperationCompleted;
        private System.Threading.SendOrPostCallback GetProjectIDOperationCompleted;
        private System.Threading.SendOrPostCallback GetProjectIDVersionedOperationCompleted;
        private System.Threading.SendOrPostCallback GetProjectNameOperationCompleted;
        private System.Threading.SendOrPostCallback UnlockProjectOperationCompleted;
        private System.Threading.SendOrPostCallback GetProjectLockOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuoteLockOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuoteUnLockOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateQuoteWorkflowStatusOperationCompleted;
        private System.Threading.SendOrPostCallback LoadWorkflowInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetDealerVendorPODataOperationCompleted;
        private System.Threading.SendOrPostCallback GetDeferredConversionDataOperationCompleted;
        private System.Threading.SendOrPostCallback UpdateDealerIntegrationStatusOperationCompleted;
        private System.Threading.SendOrPostCallback GetServerPKInfoOperationCompleted;
        private System.Threading.SendOrPostCallback GetQuoteLastUpdatedOperationCompleted;
        private System.Threading.SendOrPostCallback GetInfoForQuoteWithNoChangedLinesOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackage6OperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackageKeepLock3OperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackageKeepLock2OperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackage9OperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackage8OperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackageVersionedOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeQuotePackageKeepLockVersionedOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeLineitemMasterPackage3OperationCompleted;
        private System.Threading.SendOrPostCallback SeperateCallsForEachLineOperationCompleted;
        private System.Threading.SendOrPostCallback UnlockQuoteOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllMessagesForUserOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllRelatedQuoteIDsOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserVersionedOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserOperationCompleted;
        private System.Threading.SendOrPostCallback GetDisclaimersForClientOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteClientDisclaimerOperationCompleted;
        private System.Threading.SendOrPostCallback SaveClientDisclaimerOperationCompleted;
        private System.Threading.SendOrPostCallback SavePreferencesOperationCompleted;
        private System.Threading.SendOrPostCallback SetClientDisclaimerAsDefaultOperationCompleted;
        private System.Threading.SendOrPostCallback GetUserNameOperationCompleted;
        private System.Threading.SendOrPostCallback PostDataOperationCompleted;
        private System.Threading.SendOrPostCallback DeleteMessageOperationCompleted;
        private System.Threading.SendOrPostCallback GetMessageOperationCompleted;
        private System.Threading.SendOrPostCallback GetAllMessagesOperationCompleted;
        private System.Threading.SendOrPostCallback ClientQuotesOperationCompleted;
        private System.Threading.SendOrPostCallback ImportQuoteOperationCompleted;
        private System.Threading.SendOrPostCallback IsAliveOperationCompleted;
        private System.Threading.SendOrPostCallback CompressedQuoteCertify3OperationCompleted;
        private System.Threading.SendOrPostCallback CompressedQuoteLeadTime2OperationCompleted;
        private System.Threading.SendOrPostCallback CompressedQuoteOrder3OperationCompleted;
        private System.Threading.SendOrPostCallback GetAllCompressedMessagesForUserOperationCompleted;
        private System.Threading.SendOrPostCallback GetCompressedQuotePackageOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeAllMessagesForUserOperationCompleted;
        private System.Threading.SendOrPostCallback InitializeLineItemMasterHashCodesOperationCompleted;
        private System.Threading.SendOrPostCallback InsertCompressedMessagesNQuotesOperationCompleted;
        private System.Threading.SendOrPostCallback InsertCompressedMessagesNQuotes2OperationCompleted;
        private System.Threading.SendOrPostCallback InsertCompressedMessagesNQuotes3OperationCompleted;
        private System.Threading.SendOrPostCallback DuplicatePONumberWithOrderOperationCompleted;
        private System.Threading.SendOrPostCallback SaveCompressedQuoteToServer3OperationCompleted;
        private System.Threading.SendOrPostCallback SaveCompressedQuoteToServer4OperationCompleted;
        private System.Threading.SendOrPostCallback SaveCompressedLinesToServerOperationCompleted;
        private System.Threading.SendOrPostCallback GetTouchTimeServiceRelationshipsOperationCompleted;
        private System.Threading.SendOrPostCallback GetTouchTimeProblemRelationshipsOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
            
        /// <remarks/>
        public QuoteService(WeltaRia.WebCommon.SessionToken session, string sessionID) {
			this.Url = global::ZALDETIA.RemoteDataAccess.Properties.Settings.Default.RemoteDataAccess_sQuote_QuoteService;
			if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
			SetSessionCookie(session, sessionID);
        }
       
       public void SetSessionCookie(WeltaRia.WebCommon.SessionToken session, string sessionID) {
           this.m_oSession = session;
           this.m_sSessionID = sessionID;
       }
        
        protected override System.Net.WebRequest GetWebRequest(System.Uri uri) {
            System.Net.WebRequest request = base.GetWebRequest(uri);            
            if(m_oSession!=null) {                 
                request.Headers.Add("FENMEROSessionID", m_oSession.FENMEROSessionCookie);
                request.Headers.Add("SessionID", m_sSessionID);
            }
            return request;
        }

        /// <remarks/>
        public QuoteService() {
			this.Url = global::ZALDETIA.RemoteDataAccess.Properties.Settings.Default.RemoteDataAccess_sQuote_QuoteService;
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

        /// <remarks/>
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

        /// <remarks/>
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        /// <remarks/>
        public event FindQuoteByDesignNameCompletedEventHandler FindQuoteByDesignNameCompleted;
        
        /// <remarks/>
        public event GetQuoteStatusCompletedEventHandler GetQuoteStatusCompleted;
        
        /// <remarks/>
        public event LoadEDIStringCompletedEventHandler LoadEDIStringCompleted;
        
        /// <remarks/>
        public event GetAllOtherReorderLinesForLineItemMasterCompletedEventHandler GetAllOtherReorderLinesForLineItemMasterCompleted;
        
        /// <remarks/>
        public event SaveTemplateCompletedEventHandler SaveTemplateCompleted;
        
        /// <remarks/>
        public event GetTemplateByIDCompletedEventHandler GetTemplateByIDCompleted;
        
        /// <remarks/>
        public event GetTemplateByQuoteIDCompletedEventHandler GetTemplateByQuoteIDCompleted;
        
        /// <remarks/>
        public event GetClientSearchResultsCompletedEventHandler GetClientSearchResultsCompleted;
        
        /// <remarks/>
        public event SaveFavoriteCompletedEventHandler SaveFavoriteCompleted;
        
        /// <remarks/>
        public event GetAllUserFavoritesCompletedEventHandler GetAllUserFavoritesCompleted;
        
        /// <remarks/>
        public event GetUserFavoriteCompletedEventHandler GetUserFavoriteCompleted;
        
        /// <remarks/>
        public event GetUserFavoriteCountCompletedEventHandler GetUserFavoriteCountCompleted;
        
        /// <remarks/>
        public event DeleteFavoriteCompletedEventHandler DeleteFavoriteCompleted;
        
        /// <remarks/>
        public event IsFavoriteNameUniqueCompletedEventHandler IsFavoriteNameUniqueCompleted;
        
        /// <remarks/>
        public event GetUserSyncFavoritesCompletedEventHandler GetUserSyncFavoritesCompleted;
        
        /// <remarks/>
        public event UpdateQuoteDealerIntegrationFlag2CompletedEventHandler UpdateQuoteDealerIntegrationFlag2Completed;
        
        /// <remarks/>
        public event GetBaseCampDealerIntegrationStrayInfoCompletedEventHandler GetBaseCampDealerIntegrationStrayInfoCompleted;
        
        /// <remarks/>
        public event RetrievePPDBBackendInfoCompletedEventHandler RetrievePPDBBackendInfoCompleted;
        
        /// <remarks/>
        public event GetAllABTestsCompletedEventHandler GetAllABTestsCompleted;
        
        /// <remarks/>
        public event LoadTouchQuoteForWindowsQuotesToDownloadCompletedEventHandler LoadTouchQuoteForWindowsQuotesToDownloadCompleted;
        
        /// <remarks/>
        public event GetUpdatePKResultsForQuoteCompletedEventHandler GetUpdatePKResultsForQuoteCompleted;
        
        /// <remarks/>
        public event ModifyUpdatePKResultsCompletedEventHandler ModifyUpdatePKResultsCompleted;
        
        /// <remarks/>
        public event GetCurrentPKVersionForBrandsCompletedEventHandler GetCurrentPKVersionForBrandsCompleted;
        
        /// <remarks/>
        public event GetPKTypeCompletedEventHandler GetPKTypeCompleted;
        
        /// <remarks/>
        public event SaveSKUFilteringInformationCompletedEventHandler SaveSKUFilteringInformationCompleted;
        
        /// <remarks/>
        public event FindProductBuilderSKURecordsCompletedEventHandler FindProductBuilderSKURecordsCompleted;
        
        /// <remarks/>
        public event GetTouchTimeComponentRelationshipsCompletedEventHandler GetTouchTimeComponentRelationshipsCompleted;
        
        /// <remarks/>
        public event SaveFaxQueueDataCompletedEventHandler SaveFaxQueueDataCompleted;
        
        /// <remarks/>
        public event GetFaxQueueForDisplayCompletedEventHandler GetFaxQueueForDisplayCompleted;
        
        /// <remarks/>
        public event PreChunkFaxQueueDataCompletedEventHandler PreChunkFaxQueueDataCompleted;
        
        /// <remarks/>
        public event GetFaxQueueDataWithoutFaxDataCompletedEventHandler GetFaxQueueDataWithoutFaxDataCompleted;
        
        /// <remarks/>
        public event SendReportEmailCompletedEventHandler SendReportEmailCompleted;
        
        /// <remarks/>
        public event SendEmailMessageCompletedEventHandler SendEmailMessageCompleted;
        
        /// <remarks/>
        public event GetClientGroupsIntegrationCompletedEventHandler GetClientGroupsIntegrationCompleted;
        
        /// <remarks/>
        public event GetLockUserNameAndTimeCompletedEventHandler GetLockUserNameAndTimeCompleted;
        
        /// <remarks/>
        public event GetUsersAssociatedWithCompletedEventHandler GetUsersAssociatedWithCompleted;
        
        /// <remarks/>
        public event GetAllPOLineItemStatusIDsForQuoteCompletedEventHandler GetAllPOLineItemStatusIDsForQuoteCompleted;
        
        /// <remarks/>
        public event DoAdvanceSearchBinaryCompletedEventHandler DoAdvanceSearchBinaryCompleted;
        
        /// <remarks/>
        public event DoAdvanceSearchBinary2CompletedEventHandler DoAdvanceSearchBinary2Completed;
        
        /// <remarks/>
        public event DoAdvanceSearchWithParamsCompletedEventHandler DoAdvanceSearchWithParamsCompleted;
        
        /// <remarks/>
        public event DoAdvanceSearchCompletedEventHandler DoAdvanceSearchCompleted;
        
        /// <remarks/>
        public event GetApplicationVersionCompletedEventHandler GetApplicationVersionCompleted;
        
        /// <remarks/>
        public event SendUploadQuoteLoggingInfoCompletedEventHandler SendUploadQuoteLoggingInfoCompleted;
        
        /// <remarks/>
        public event IsQuoteLockedCompletedEventHandler IsQuoteLockedCompleted;
        
        /// <remarks/>
        public event AddToImportQueueCompletedEventHandler AddToImportQueueCompleted;
        
        /// <remarks/>
        public event ImportLineItemCompletedEventHandler ImportLineItemCompleted;
        
        /// <remarks/>
        public event SaveQuotePaymentCompletedEventHandler SaveQuotePaymentCompleted;
        
        /// <remarks/>
        public event GetQuotePaymentsToRefundCompletedEventHandler GetQuotePaymentsToRefundCompleted;
        
        /// <remarks/>
        public event SetQuoteStatusCompletedEventHandler SetQuoteStatusCompleted;
        
        /// <remarks/>
        public event AddToRestoreQuoteQueueCompletedEventHandler AddToRestoreQuoteQueueCompleted;
        
        /// <remarks/>
        public event GetArchivedQuoteNumberCompletedEventHandler GetArchivedQuoteNumberCompleted;
        
        /// <remarks/>
        public event SaveLineLevelInstallationChargesCompletedEventHandler SaveLineLevelInstallationChargesCompleted;
        
        /// <remarks/>
        public event SaveQuoteNotesCompletedEventHandler SaveQuoteNotesCompleted;
        
        /// <remarks/>
        public event GetResourceSchedulingSearchResultInfoForQuoteCompletedEventHandler GetResourceSchedulingSearchResultInfoForQuoteCompleted;
        
        /// <remarks/>
        public event GetQuoteNotesForQuotesCompletedEventHandler GetQuoteNotesForQuotesCompleted;
        
        /// <remarks/>
        public event GetNextChildQuoteNumberCompletedEventHandler GetNextChildQuoteNumberCompleted;
        
        /// <remarks/>
        public event GetNextQuotenumberCompletedEventHandler GetNextQuotenumberCompleted;
        
        /// <remarks/>
        public event GetPreparedByUsernameCompletedEventHandler GetPreparedByUsernameCompleted;
        
        /// <remarks/>
        public event GetDXFForLineItemCompletedEventHandler GetDXFForLineItemCompleted;
        
        /// <remarks/>
        public event FindQuoteForWarrantyInfoCompletedEventHandler FindQuoteForWarrantyInfoCompleted;
        
        /// <remarks/>
        public event GetAllLinesForWarrantyInfoCompletedEventHandler GetAllLinesForWarrantyInfoCompleted;
        
        /// <remarks/>
        public event UpdateTerminalServerLoginFlagCompletedEventHandler UpdateTerminalServerLoginFlagCompleted;
        
        /// <remarks/>
        public event CheckProcessQueueCompletedEventHandler CheckProcessQueueCompleted;
        
        /// <remarks/>
        public event GetAllClientsCompletedEventHandler GetAllClientsCompleted;
        
        /// <remarks/>
        public event GetAllClients2CompletedEventHandler GetAllClients2Completed;
        
        /// <remarks/>
        public event GetAllClients3CompletedEventHandler GetAllClients3Completed;
        
        /// <remarks/>
        public event GetAllClients4CompletedEventHandler GetAllClients4Completed;
        
        /// <remarks/>
        public event GetAllClients5CompletedEventHandler GetAllClients5Completed;
        
        /// <remarks/>
        public event GetAllClients6CompletedEventHandler GetAllClients6Completed;
        
        /// <remarks/>
        public event GetAllClients7CompletedEventHandler GetAllClients7Completed;
        
        /// <remarks/>
        public event GetAllClients8CompletedEventHandler GetAllClients8Completed;
        
        /// <remarks/>
        public event GetUsersToClientsCompletedEventHandler GetUsersToClientsCompleted;
        
        /// <remarks/>
        public event GetParentClientsCompletedEventHandler GetParentClientsCompleted;
        
        /// <remarks/>
        public event GetChildClientsCompletedEventHandler GetChildClientsCompleted;
        
        /// <remarks/>
        public event GetClientIDsForIntegrationIDCompletedEventHandler GetClientIDsForIntegrationIDCompleted;
        
        /// <remarks/>
        public event GetAllPKTestGroupsCompletedEventHandler GetAllPKTestGroupsCompleted;
        
        /// <remarks/>
        public event GetPKTestGroupByNameCompletedEventHandler GetPKTestGroupByNameCompleted;
        
        /// <remarks/>
        public event GetPKTestGroupCompletedEventHandler GetPKTestGroupCompleted;
        
        /// <remarks/>
        public event PKGroupExistsCompletedEventHandler PKGroupExistsCompleted;
        
        /// <remarks/>
        public event PKGroupExistsByNameCompletedEventHandler PKGroupExistsByNameCompleted;
        
        /// <remarks/>
        public event PKTestExistsCompletedEventHandler PKTestExistsCompleted;
        
        /// <remarks/>
        public event GetClientIDFromPKGroupCompletedEventHandler GetClientIDFromPKGroupCompleted;
        
        /// <remarks/>
        public event PKTestExistsByNameCompletedEventHandler PKTestExistsByNameCompleted;
        
        /// <remarks/>
        public event AddPKTestGroupCompletedEventHandler AddPKTestGroupCompleted;
        
        /// <remarks/>
        public event DeletePKTestGroupCompletedEventHandler DeletePKTestGroupCompleted;
        
        /// <remarks/>
        public event GetAllPKTestsLimitedInfoCompletedEventHandler GetAllPKTestsLimitedInfoCompleted;
        
        /// <remarks/>
        public event GetAllPKTestsCompletedEventHandler GetAllPKTestsCompleted;
        
        /// <remarks/>
        public event GetPKTestByNameCompletedEventHandler GetPKTestByNameCompleted;
        
        /// <remarks/>
        public event GetPKTestCompletedEventHandler GetPKTestCompleted;
        
        /// <remarks/>
        public event GetNomenclatureTestResultDataCompletedEventHandler GetNomenclatureTestResultDataCompleted;
        
        /// <remarks/>
        public event DeletePKTestCompletedEventHandler DeletePKTestCompleted;
        
        /// <remarks/>
        public event MovePKTestCompletedEventHandler MovePKTestCompleted;
        
        /// <remarks/>
        public event AddPKTestCompletedEventHandler AddPKTestCompleted;
        
        /// <remarks/>
        public event PerformContactSearchCompletedEventHandler PerformContactSearchCompleted;
        
        /// <remarks/>
        public event PerformContactSearch2CompletedEventHandler PerformContactSearch2Completed;
        
        /// <remarks/>
        public event GetContactCompletedEventHandler GetContactCompleted;
        
        /// <remarks/>
        public event AddContactCompletedEventHandler AddContactCompleted;
        
        /// <remarks/>
        public event DeleteContactCompletedEventHandler DeleteContactCompleted;
        
        /// <remarks/>
        public event GetContactLastUpdatedCompletedEventHandler GetContactLastUpdatedCompleted;
        
        /// <remarks/>
        public event InitializeIntegrationQuotePackageCompletedEventHandler InitializeIntegrationQuotePackageCompleted;
        
        /// <remarks/>
        public event InitializeIntegrationQuotePackage2CompletedEventHandler InitializeIntegrationQuotePackage2Completed;
        
        /// <remarks/>
        public event GetQuotesForUserByDealerFlagCompletedEventHandler GetQuotesForUserByDealerFlagCompleted;
        
        /// <remarks/>
        public event UpdateQuoteDealerIntegrationFlagCompletedEventHandler UpdateQuoteDealerIntegrationFlagCompleted;
        
        /// <remarks/>
        public event UpdateQuotesDealerIntegrationFlagsCompletedEventHandler UpdateQuotesDealerIntegrationFlagsCompleted;
        
        /// <remarks/>
        public event UpdateQuoteErrorStatusAndMessageCompletedEventHandler UpdateQuoteErrorStatusAndMessageCompleted;
        
        /// <remarks/>
        public event GetCompressedIntegrationQuotePackageCompletedEventHandler GetCompressedIntegrationQuotePackageCompleted;
        
        /// <remarks/>
        public event GetLineItemHistoryLineNumbersCompletedEventHandler GetLineItemHistoryLineNumbersCompleted;
        
        /// <remarks/>
        public event LoadLineItemMasterHistoryCompletedEventHandler LoadLineItemMasterHistoryCompleted;
        
        /// <remarks/>
        public event LoadLineItemHistoryCompletedEventHandler LoadLineItemHistoryCompleted;
        
        /// <remarks/>
        public event LoadQuoteHistoryCompletedEventHandler LoadQuoteHistoryCompleted;
        
        /// <remarks/>
        public event UpdateChildQuoteFlagCompletedEventHandler UpdateChildQuoteFlagCompleted;
        
        /// <remarks/>
        public event DuplicatePONumberCompletedEventHandler DuplicatePONumberCompleted;
        
        /// <remarks/>
        public event WillQuoteExceedClientCreditLimitCompletedEventHandler WillQuoteExceedClientCreditLimitCompleted;
        
        /// <remarks/>
        public event ValidateLineItemMasterIDsCompletedEventHandler ValidateLineItemMasterIDsCompleted;
        
        /// <remarks/>
        public event SaveUserPricingPreferencesCompletedEventHandler SaveUserPricingPreferencesCompleted;
        
        /// <remarks/>
        public event SaveUserDiscountCodesCompletedEventHandler SaveUserDiscountCodesCompleted;
        
        /// <remarks/>
        public event CompressedQuoteBook3CompletedEventHandler CompressedQuoteBook3Completed;
    }
}
