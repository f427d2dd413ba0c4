using System;

namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.CodeDom.Compiler;
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Xml.Serialization;


    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetUserCacheOptionsCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetUserCacheOptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public string Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class UpdateUserCacheOptionsCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal UpdateUserCacheOptionsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetSupportedUsersForUserVersionedCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetSupportedUsersForUserVersionedCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string serializedOutput {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetSupportedUsersForUserCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetSupportedUsersForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string serializedSupportedUsers {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class SaveSupportedUsersForUserCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal SaveSupportedUsersForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class UpdateEULAVersionCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal UpdateEULAVersionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetEULAAcceptedVersionCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetEULAAcceptedVersionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public int acceptedVersion {
            get {
                this.RaiseExceptionIfNecessary();
                return ((int)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class UpdatePricingProfileCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal UpdatePricingProfileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string outputParams {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class DeletePricingProfileCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal DeletePricingProfileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string outputParams {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class AddPricingProfileCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal AddPricingProfileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string outputParams {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetUserPricingProfilesCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetUserPricingProfilesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string outputParams {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetPricingProfileCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetPricingProfileCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string outputParams {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class SaveUserTwoStepCompanyCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal SaveUserTwoStepCompanyCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetDefaultTwoStepCompanyIDCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetDefaultTwoStepCompanyIDCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public System.Guid defaultId {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Guid)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class UserEmailAddressIsUniqueCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal UserEmailAddressIsUniqueCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public bool isUnique {
            get {
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class UserIntegrationIdIsUniqueCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal UserIntegrationIdIsUniqueCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public bool isUnique {
            get {
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetTwoStepCompaniesForUserCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetTwoStepCompaniesForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string companiesSerialized {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class RemoveTwoStepCompanyForUserCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal RemoveTwoStepCompanyForUserCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class GetClientLockCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal GetClientLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }

        /// <remarks/>
        public System.String LockedByUserName {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.String)(this.results[1]));
            }
        }

        /// <remarks/>
        public System.DateTime LockedTime {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.DateTime)(this.results[2]));
            }
        }

        /// <remarks/>
        public System.Boolean Success {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Boolean)(this.results[3]));
            }
        }
    }

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class ReleaseClientLockCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal ReleaseClientLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }

        /// <remarks/>
        public System.Boolean Success {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Boolean)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public partial class CheckClientLockCompletedEventArgs : AsyncCompletedEventArgs {
        private object[] results;

        internal CheckClientLockCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }

        /// <remarks/>
        public ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.UserManagement.sUserManagementServices.ReturnCodes)(this.results[0]));
            }
        }

        /// <remarks/>
        public System.Boolean Success {
            get {
                this.RaiseExceptionIfNecessary();
                return ((System.Boolean)(this.results[1]));
            }
        }
    }
}

namespace ZALDETIA.UserManagement.Properties {

    // This class allows you to handle specific events on the settings class:
    //  The SettingChanging event is raised before a setting's value is changed.
    //  The PropertyChanged event is raised after a setting's value is changed.
    //  The SettingsLoaded event is raised after the setting values are loaded.
    //  The SettingsSaving event is raised before the setting values are saved.
    internal sealed partial class Settings {
    }
}

namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.CodeDom.Compiler;
    
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUserCacheOptionsCompletedEventHandler(object sender, GetUserCacheOptionsCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void InitializeGetClientListForUserCompletedEventHandler(object sender, InitializeGetClientListForUserCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void InitializeGetClientsAssocWithUserCompletedEventHandler(object sender, InitializeGetClientsAssocWithUserCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void InitializeGetClientsAssociatedWithCompletedEventHandler(object sender, InitializeGetClientsAssociatedWithCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSupportedUsersForUserVersionedCompletedEventHandler(object sender, GetSupportedUsersForUserVersionedCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSupportedUsersForUserCompletedEventHandler(object sender, GetSupportedUsersForUserCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void SaveSupportedUsersForUserCompletedEventHandler(object sender, SaveSupportedUsersForUserCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetEULAAcceptedVersionCompletedEventHandler(object sender, GetEULAAcceptedVersionCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void DeletePricingProfileCompletedEventHandler(object sender, DeletePricingProfileCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void AddPricingProfileCompletedEventHandler(object sender, AddPricingProfileCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUserPricingProfilesCompletedEventHandler(object sender, GetUserPricingProfilesCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetPricingProfileCompletedEventHandler(object sender, GetPricingProfileCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void SaveUserTwoStepCompanyCompletedEventHandler(object sender, SaveUserTwoStepCompanyCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetDefaultTwoStepCompanyIDCompletedEventHandler(object sender, GetDefaultTwoStepCompanyIDCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetTwoStepCompaniesForUserCompletedEventHandler(object sender, GetTwoStepCompaniesForUserCompletedEventArgs e);
    
    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void RemoveTwoStepCompanyForUserCompletedEventHandler(object sender, RemoveTwoStepCompanyForUserCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetClientLockCompletedEventHandler(object sender, GetClientLockCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void ReleaseClientLockCompletedEventHandler(object sender, ReleaseClientLockCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void CheckClientLockCompletedEventHandler(object sender, CheckClientLockCompletedEventArgs e);
}
namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.CodeDom.Compiler;

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void RetrievePossibleGroupsForCompletedEventHandler(object sender, RetrievePossibleGroupsForCompletedEventArgs e);
}

namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.CodeDom.Compiler;

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void DeleteClientCompletedEventHandler(object sender, DeleteClientCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void RemoveAllUserToClientRelationCompletedEventHandler(object sender, RemoveAllUserToClientRelationCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void CheckForManagerSecurityLevelCompletedEventHandler(object sender, CheckForManagerSecurityLevelCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void CheckForClientManagerSecurityLevelCompletedEventHandler(object sender, CheckForClientManagerSecurityLevelCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void DeleteUserCompletedEventHandler(object sender, DeleteUserCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetCompanyCompletedEventHandler(object sender, GetCompanyCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetAllReportsCompletedEventHandler(object sender, GetAllReportsCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetClientListForUserCompletedEventHandler(object sender, GetClientListForUserCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetReportsForClientCompletedEventHandler(object sender, GetReportsForClientCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void SetReportsForClientCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void ReleaseLockCompletedEventHandler(object sender, System.ComponentModel.AsyncCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetCompressedDataCompletedEventHandler(object sender, GetCompressedDataCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void CheckUserDataConsistencyCompletedEventHandler(object sender, CheckUserDataConsistencyCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetLockCompletedEventHandler(object sender, GetLockCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetMachinesAssociatedWithCompletedEventHandler(object sender, GetMachinesAssociatedWithCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetClientsAssociatedWithCompletedEventHandler(object sender, GetClientsAssociatedWithCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUsersAssociatedWithCompletedEventHandler(object sender, GetUsersAssociatedWithCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetClientInfoCompletedEventHandler(object sender, GetClientInfoCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void CheckForUserNameCompletedEventHandler(object sender, CheckForUserNameCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUserInfoCompletedEventHandler(object sender, GetUserInfoCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void InsertUserCompletedEventHandler(object sender, InsertUserCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void IsAliveCompletedEventHandler(object sender, IsAliveCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetBusinessSegmentOptionsCompletedEventHandler(object sender, GetBusinessSegmentOptionsCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetWindowStoreOptionsCompletedEventHandler(object sender, GetWindowStoreOptionsCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUserInfoVersionedCompletedEventHandler(object sender, GetUserInfoVersionedCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void InsertUserVersionedCompletedEventHandler(object sender, InsertUserVersionedCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUsersAssociatedWithVersionedCompletedEventHandler(object sender, GetUsersAssociatedWithVersionedCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetUsersAssociatedWithUserCompletedEventHandler(object sender, GetUsersAssociatedWithUserCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetAssociatedUsersCompletedEventHandler(object sender, GetAssociatedUsersCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetCompanyCorrespondingToCompletedEventHandler(object sender, GetCompanyCorrespondingToCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void IsQuotePrintHeaderExistCompletedEventHandler(object sender, IsQuotePrintHeaderExistCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetQuotePrintHeadersCompletedEventHandler(object sender, GetQuotePrintHeadersCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void SaveQuotePrintHeadersCompletedEventHandler(object sender, SaveQuotePrintHeadersCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetSalesRepCorrespondingToCompletedEventHandler(object sender, GetSalesRepCorrespondingToCompletedEventArgs e);

    /// <remarks/>
    [GeneratedCodeAttribute("System.Web.Services", "4.8.3752.0")]
    public delegate void GetDiscountsForClientLimitedInfoCompletedEventHandler(object sender, GetDiscountsForClientLimitedInfoCompletedEventArgs e);
}
namespace ZALDETIA.UserManagement.sUserManagementServices {
    using System.Xml.Serialization;


    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3752.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public enum ReturnCodes {
        
        /// <remarks/>
        BadUserNameOrPassword = 0,
        
        /// <remarks/>
        NetworkProblems = 1,
        
        /// <remarks/>
        InvalidSessionID = 2,
        
        /// <remarks/>
        BadUserID = 3,
        
        /// <remarks/>
        Success = 4,
        
        /// <remarks/>
        SystemClosed = 5,
        
        /// <remarks/>
        UserLocked = 6,
        
        /// <remarks/>
        SystemError = 7,
        
        /// <remarks/>
        QuoteExpired = 8,
        
        /// <remarks/>
        QuoteInvalid = 9,
        
        /// <remarks/>
        ServerError = 10,
        
        /// <remarks/>
        DataConcurrencyError = 11,
        
        /// <remarks/>
        DBNull = 12,
        
        /// <remarks/>
        AccessServerDatabaseError = 13,
        
        /// <remarks/>
        InvalidDirectory = 14,
        
        /// <remarks/>
        InvalidFile = 15,
        
        /// <remarks/>
        QuoteLocked = 16,
        
        /// <remarks/>
        UserNotFound = 17,
        
        /// <remarks/>
        Canceled = 18,
        
        /// <remarks/>
        SupportIssue = 19,
        
        /// <remarks/>
        SuccessButPasswordAboutToExpire = 20,
        
        /// <remarks/>
        PasswordExpired = 21,

        /// <remarks/>
        DataNotFoundInDatabase = 22,

        /// <remarks/>
        NotFinished = 23,

        /// <remarks/>
        InvalidUserForApplication = 24,

        /// <remarks/>
        InvalidAuthenticationKey = 25,

        /// <remarks/>
        InactiveUser = 26,

        /// <remarks/>
        QuoteHasBeenArchived = 27,

        /// <remarks/>
        InvalidDeviceForUser = 28,

        /// <remarks/>
        ServerUpdating = 29,

        /// <remarks/>
        IncompatibleVersion = 30,

        /// <remarks/>
        FileNotFound = 31,
    }
}
namespace ZALDETIA.UserManagement.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.7.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/FENMEROWebServices/UserManagementServices.asmx")]
        public string UserManagementDataAccess_sUserManagementServices_UserManagementServices {
            get {
                return ((string)(this["UserManagementDataAccess_sUserManagementServices_UserManagementServices"]));
            }
        }
    }
}
