#pragma warning disable 1591

namespace ZALDETIA.Autoloader.sSecureServices {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Each event has its own delegate type named after its operation, so a handler attached
        /// here is never invoked for completions of any other operation; a caller issuing several
        /// kinds of call must subscribe to every event it wants to observe.
        /// </summary>
        public event GetUnavailableDatesForResourceGroupCompletedEventHandler GetUnavailableDatesForResourceGroupCompleted;
        
        public event GetUnavailableDatesForUserCompletedEventHandler GetUnavailableDatesForUserCompleted;
        
        public event LoadAppointmentsForContactsCompletedEventHandler LoadAppointmentsForContactsCompleted;
        
        public event LoadResourceGroupsCompletedEventHandler LoadResourceGroupsCompleted;
        
        /// <summary>
        /// Reads and writes of the same data, such as loading and saving appointments, resource
        /// groups or unavailable dates, complete on different events, so a handler that must run
        /// after a save has to be attached to the Save event rather than the matching Get or Load
        /// event.
        /// </summary>
        public event SaveAppointmentCompletedEventHandler SaveAppointmentCompleted;
        
        public event SaveAppointmentCancellationReasonsCompletedEventHandler SaveAppointmentCancellationReasonsCompleted;
        
        public event SaveResourceGroupCompletedEventHandler SaveResourceGroupCompleted;
        
        public event SaveTouchTimeInfoForQuoteCompletedEventHandler SaveTouchTimeInfoForQuoteCompleted;
        
        public event SaveUnavailableDatesForResourceGroupCompletedEventHandler SaveUnavailableDatesForResourceGroupCompleted;
        
        public event SaveUnavailableDatesForUserCompletedEventHandler SaveUnavailableDatesForUserCompleted;
        
        /// <summary>
        /// Handlers are added with += and removed with -=; because these are instance events, an
        /// attached handler keeps its subscriber reachable for as long as this proxy object lives,
        /// unless it is removed.
        /// </summary>
        public event GetUserCompletedEventHandler GetUserCompleted;
        
        public event GetUserLastUpdateCompletedEventHandler GetUserLastUpdateCompleted;
        
        public event GetUserEmailCompletedEventHandler GetUserEmailCompleted;
        
        public event GetDealerVendorsCompletedEventHandler GetDealerVendorsCompleted;
        
        public event GetPKVendorsCompletedEventHandler GetPKVendorsCompleted;
        
        /// <summary>
        /// The workflow, task and workflow group events below split each entity's Get, Save and
        /// Delete outcomes across separate events, so a delete completion never reaches a handler
        /// attached only to the matching save.
        /// </summary>
        public event LoadWorkflowStatusCompletedEventHandler LoadWorkflowStatusCompleted;
        
        public event LoadWorkflowGroupCompletedEventHandler LoadWorkflowGroupCompleted;
        
        public event LoadEnvironmentInfoCompletedEventHandler LoadEnvironmentInfoCompleted;
        
        public event GetAllWorkflowsCompletedEventHandler GetAllWorkflowsCompleted;
        
        public event SaveWorkflowCompletedEventHandler SaveWorkflowCompleted;
        
        public event DeleteWorkflowCompletedEventHandler DeleteWorkflowCompleted;
        
        public event GetAllTasksCompletedEventHandler GetAllTasksCompleted;
        
        public event SaveTaskCompletedEventHandler SaveTaskCompleted;
        
        public event GetAllWorkflowGroupsCompletedEventHandler GetAllWorkflowGroupsCompleted;
        
        public event GetWorkflowGroupCompletedEventHandler GetWorkflowGroupCompleted;
        
        public event SaveWorkflowGroupCompletedEventHandler SaveWorkflowGroupCompleted;
        
        /// <summary>
        /// The two task count events are distinct members with distinct delegate types, one for
        /// counting by workflow group and one for counting by task ID, and their handlers are not
        /// interchangeable.
        /// </summary>
        public event GetCountTasksWithWorkflowGroupCompletedEventHandler GetCountTasksWithWorkflowGroupCompleted;
        
        public event GetCountTasksWithTaskIDCompletedEventHandler GetCountTasksWithTaskIDCompleted;
        
        public event DeleteWorkflowGroupCompletedEventHandler DeleteWorkflowGroupCompleted;
        
        public event DeleteTaskCompletedEventHandler DeleteTaskCompleted;
        
        public event FindWorkflowCompletedEventHandler FindWorkflowCompleted;
        
        public event SaveQuoteWFInfoCompletedEventHandler SaveQuoteWFInfoCompleted;
        
        public event DeleteQuoteWFInfoCompletedEventHandler DeleteQuoteWFInfoCompleted;
        
        public event GetAllQuoteWFInfosCompletedEventHandler GetAllQuoteWFInfosCompleted;
        
        public event GetQuoteWFInfosForUserCompletedEventHandler GetQuoteWFInfosForUserCompleted;
        
        public event GetQuoteTasksForUserCompletedEventHandler GetQuoteTasksForUserCompleted;
        
        public event GetCustomProcessQuoteTasksForUserCompletedEventHandler GetCustomProcessQuoteTasksForUserCompleted;
        
        public event GetCustomProcessTasksForUserCompletedEventHandler GetCustomProcessTasksForUserCompleted;
        
        /// <summary>
        /// Versioned variants are separate events rather than overloads, so a handler on the
        /// unversioned line item event never sees versioned results, and the reverse also holds.
        /// </summary>
        public event GetLineItemInfoCompletedEventHandler GetLineItemInfoCompleted;
        
        public event GetLineItemInfoVersionedCompletedEventHandler GetLineItemInfoVersionedCompleted;
        
        public event GetNotificationsForUserCompletedEventHandler GetNotificationsForUserCompleted;
        
        public event GetQuoteWFInfoCompletedEventHandler GetQuoteWFInfoCompleted;
        
        public event SaveWorkflowUnavailableDatesCompletedEventHandler SaveWorkflowUnavailableDatesCompleted;
        
        public event GetWorkflowUnavailableDatesCompletedEventHandler GetWorkflowUnavailableDatesCompleted;
        
        /// <summary>
        /// Singular and plural license lookups, for a user or for a client, are also distinct
        /// events whose names differ only slightly, so check the exact name when subscribing.
        /// </summary>
        public event GetLicenseIDsForUserCompletedEventHandler GetLicenseIDsForUserCompleted;
        
        public event GetLicenseIDForClientCompletedEventHandler GetLicenseIDForClientCompleted;
        
        public event GetLicensedApplicationsCompletedEventHandler GetLicensedApplicationsCompleted;
        
        public event GetLicensesCompletedEventHandler GetLicensesCompleted;
        
        public event GetClientsToLicensesCompletedEventHandler GetClientsToLicensesCompleted;
        
        public event DealerCallBackNeedsQuestionCompletedEventHandler DealerCallBackNeedsQuestionCompleted;
        
        public event DealerCallBackSaveResponseCompletedEventHandler DealerCallBackSaveResponseCompleted;
        
        /// <summary>
        /// The installation charge and category events repeat the versioned split, and each of
        /// their delete and save operations has its own event as well.
        /// </summary>
        public event GetInstallationChargesAllCompletedEventHandler GetInstallationChargesAllCompleted;
        
        public event GetInstallationChargesAllVersionedCompletedEventHandler GetInstallationChargesAllVersionedCompleted;
        
        public event GetInstallationCategoriesCompletedEventHandler GetInstallationCategoriesCompleted;
        
        public event GetInstallationCategoriesVersionedCompletedEventHandler GetInstallationCategoriesVersionedCompleted;
        
        public event InstallationCategoriesDeleteCompletedEventHandler InstallationCategoriesDeleteCompleted;
        
        public event SaveInstallationCategoryListCompletedEventHandler SaveInstallationCategoryListCompleted;
        
        public event DeleteInstallationChargesCompletedEventHandler DeleteInstallationChargesCompleted;
        
        public event SaveInstallationChargesCompletedEventHandler SaveInstallationChargesCompleted;
        
        /// <summary>
        /// Machine ID authentication completes through an ordinary field-like event with no custom
        /// accessors, just like every other event in this class.
        /// </summary>
        public event AuthenticateMachineIDCompletedEventHandler AuthenticateMachineIDCompleted;
        
        public event GetClientsToReportsAssociationSettingCompletedEventHandler GetClientsToReportsAssociationSettingCompleted;
        
        public event GetClientTaxCodesCompletedEventHandler GetClientTaxCodesCompleted;
        
        public event GetPriceBooksCompletedEventHandler GetPriceBooksCompleted;
        
        public event GetQuoteHeaderExpandableFieldsCompletedEventHandler GetQuoteHeaderExpandableFieldsCompleted;
        
        public event GetQuoteTemplatesCompletedEventHandler GetQuoteTemplatesCompleted;
        
        /// <summary>
        /// The payment terms events differ only by the List suffix, yet each is a separate member
        /// with its own handler type.
        /// </summary>
        public event GetDealerCustomerPaymentTermsCompletedEventHandler GetDealerCustomerPaymentTermsCompleted;
        
        public event GetDealerCustomerPaymentTermsListCompletedEventHandler GetDealerCustomerPaymentTermsListCompleted;
        
        public event GetExcludeDaysCompletedEventHandler GetExcludeDaysCompleted;
        
        public event GetDiscountCodesCompletedEventHandler GetDiscountCodesCompleted;
        
        /// <summary>
        /// The preferences lookups come in two separately declared events.
        /// </summary>
        public event GetPreferencesGlobalChangesCompletedEventHandler GetPreferencesGlobalChangesCompleted;
        
        /// <summary>
        /// The numbered preferences event has its own delegate type, so code that moves from the
        /// first preferences call to the second must move its subscription too.
        /// </summary>
        public event GetPreferencesGlobalChanges2CompletedEventHandler GetPreferencesGlobalChanges2Completed;
    }
}

#pragma warning restore 1591
