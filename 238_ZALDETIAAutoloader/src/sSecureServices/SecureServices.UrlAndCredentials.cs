/*
 * A partial SOAP client proxy that holds the service endpoint URL, a custom SOAP header value, the
 * choice of whether to send the process's default Windows credentials, and one completion event
 * per named service operation. The constructor reads the endpoint from application settings and
 * picks a credential mode from it. The Url and UseDefaultCredentials members hide the base-class
 * members and share the useDefaultCredentialsSetExplicitly flag. Because of that flag, default
 * credentials switched on automatically for a local file-system URL are switched off again when
 * the URL moves elsewhere, while a caller's own choice is left alone.
 */
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using ZALDETIA.Autoloader.Properties;

namespace ZALDETIA.Autoloader.sSecureServices {
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Backing store for ZALDETIASoapHeaderValue; in this code it changes only through that
        /// property's setter.
        /// </summary>
        private ZALDETIASoapHeader zaldeTiaSoapHeaderValueField;

        /// <summary>
        /// Sets Url before looking at it, because the credential decision depends on which endpoint
        /// was loaded.
        /// </summary>
        public SecureServices() {
            // This assignment goes through the Url setter below, not straight to the base
            // property.
            this.Url = Settings.Default.AutoloaderWebDataAccess_sSecureServices_SecureServices;
            // For a local file-system endpoint, default credentials are turned on as an automatic
            // choice. That choice stays open to being undone by a later Url change.
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                // This has to come after the previous line, because the UseDefaultCredentials
                // setter always raises the flag to true. Resetting it here marks the choice as
                // automatic rather than the caller's.
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                // For a remote endpoint the credential setting counts as explicit, so later Url
                // changes never alter it.
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }

        /// <summary>
        /// Exposes the header object without copying or checking it; a null value is stored as is.
        /// </summary>
        public ZALDETIASoapHeader ZALDETIASoapHeaderValue {
            get {
                return this.zaldeTiaSoapHeaderValueField;
            }
            set {
                this.zaldeTiaSoapHeaderValueField = value;
            }
        }

        /// <summary>
        /// Hides the base Url, so this setter runs only when the object is accessed through the
        /// SecureServices type. A reference typed as the base class bypasses it.
        /// </summary>
        public string Url {
            get {
                return base.Url;
            } set {
                // All three conditions must hold: the current URL is local, default credentials
                // were chosen automatically, and the new URL is not local. For example, a proxy
                // built with a local path has the flag false and credentials on. Setting Url to a
                // remote address then turns credentials off. If the caller had assigned
                // UseDefaultCredentials at any point, the flag is true and nothing changes.
                if ((
                            (IsLocalFileSystemWebService(base.Url) == true)
                            && (this.useDefaultCredentialsSetExplicitly == false))
                            && (IsLocalFileSystemWebService(value) == false)) {
                    // Writes the base property directly so the flag stays false and the choice
                    // still counts as automatic.
                    base.UseDefaultCredentials = false;
                }
                // Assigned only after the check, because the check needs the old URL in base.Url.
                base.Url = value;
            }
        }

        /// <summary>
        /// Hides the base property so that every assignment through this type is recorded as the
        /// caller's explicit choice.
        /// </summary>
        public bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                // The base value is updated first, then the flag is set.
                base.UseDefaultCredentials = value;
                // The flag is raised on every assignment, even when the value is false or
                // unchanged. After that, Url changes no longer touch the credential setting.
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }

        /// <summary>
        /// The completion events for the service's asynchronous operations start here, one event
        /// per operation name; each stays null until a handler subscribes.
        /// </summary>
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

        /// <summary>
        /// Each of these events is a separate delegate field, so subscribing to one operation's
        /// completion has no effect on the others.
        /// </summary>
        public event GetDataForLocalSyncCompletedEventHandler GetDataForLocalSyncCompleted;

        public event GetQBMSConnectionTicketForClientCompletedEventHandler GetQBMSConnectionTicketForClientCompleted;

        public event HasTemplatesCompletedEventHandler HasTemplatesCompleted;

        public event GetLoginSynchronizationCategoriesCompletedEventHandler GetLoginSynchronizationCategoriesCompleted;

        public event GetLoginSynchronizationCategories2CompletedEventHandler GetLoginSynchronizationCategories2Completed;

        public event ResetPasswordCompletedEventHandler ResetPasswordCompleted;

        public event GetSystemMarginSettingsCompletedEventHandler GetSystemMarginSettingsCompleted;

        public event SaveClientCompletedEventHandler SaveClientCompleted;

        public event GetClientListForContactInfoCompletedEventHandler GetClientListForContactInfoCompleted;

        public event GetLocalizationsCompletedEventHandler GetLocalizationsCompleted;

        public event QuoteTaskHasAppointmentsCompletedEventHandler QuoteTaskHasAppointmentsCompleted;

        public event SaveClientToSalesRepCompletedEventHandler SaveClientToSalesRepCompleted;

        public event SumOfLineItemsCompletedEventHandler SumOfLineItemsCompleted;

        public event GetClientsForScheduledQuoteTasksCompletedEventHandler GetClientsForScheduledQuoteTasksCompleted;

        public event GetQuoteTaskSearchResultsCompletedEventHandler GetQuoteTaskSearchResultsCompleted;

        public event GetScheduledTaskQuoteDetailsCompletedEventHandler GetScheduledTaskQuoteDetailsCompleted;

        public event GetMiscDataCompletedEventHandler GetMiscDataCompleted;

        public event GetTrainingDataCompletedEventHandler GetTrainingDataCompleted;

        public event NeedAUsernameCompletedEventHandler NeedAUsernameCompleted;

        public event GetAttributeSignOffDisclaimerCompletedEventHandler GetAttributeSignOffDisclaimerCompleted;

        public event SaveAttributeSignOffDisclaimerCompletedEventHandler SaveAttributeSignOffDisclaimerCompleted;

        public event DeleteAttributeSignOffDisclaimerCompletedEventHandler DeleteAttributeSignOffDisclaimerCompleted;

        public event GetSalesTerritoriesForUserCompletedEventHandler GetSalesTerritoriesForUserCompleted;

        public event GetAllCustomerPriceItemsCompletedEventHandler GetAllCustomerPriceItemsCompleted;

        public event GetMachineNameCompletedEventHandler GetMachineNameCompleted;

        public event GetClientNameCompletedEventHandler GetClientNameCompleted;

        public event GetShippingMethodNameCompletedEventHandler GetShippingMethodNameCompleted;

        public event GetShippingZoneNameCompletedEventHandler GetShippingZoneNameCompleted;

        public event GetTwoStepCompanyNameCompletedEventHandler GetTwoStepCompanyNameCompleted;

        public event InitializeVersioningCompletedEventHandler InitializeVersioningCompleted;

        public event GetTranslatedPrefsGlobalChangesCompletedEventHandler GetTranslatedPrefsGlobalChangesCompleted;

        public event GetBrandVersionFilteringRulesCompletedEventHandler GetBrandVersionFilteringRulesCompleted;

        public event GetUserQuotePrintHeaderLastUpdateCompletedEventHandler GetUserQuotePrintHeaderLastUpdateCompleted;

        public event GetQuotePrintHeadersCompletedEventHandler GetQuotePrintHeadersCompleted;

        public event GetClientsForUserCompletedEventHandler GetClientsForUserCompleted;

        public event GetClientsForUser2CompletedEventHandler GetClientsForUser2Completed;

        public event GetUserClientNameCompletedEventHandler GetUserClientNameCompleted;

        public event SetUserPasswordCompletedEventHandler SetUserPasswordCompleted;

        /// <summary>
        /// Like every event declared above, this one has no handler attached in this code; callers
        /// subscribe before starting the matching asynchronous call if they need its result.
        /// </summary>
        public event GetCenterpointDBPasswordCompletedEventHandler GetCenterpointDBPasswordCompleted;
    }
}
