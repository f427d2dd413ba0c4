namespace ZALDETIA.AutoloaderLib {
    
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;

    
    public enum AutoloaderBaseCampMetricType {
        
        BaseCampService,
        
        BaseCampSilent,
        
        SilentMode,
        
        UIMode,
    }

    
    public enum AutoloaderBaseCampCancelType {
        
        None,
        
        UserCanceled,
        
        UserUpdateNow,
        
        AutoCancel,
    }

    
    public enum AutoloaderBaseCampBinaryPatchResult {
        
        None,
        
        NotIncluded,
        
        NotAttempted,
        
        Successful,
        
        Unsuccessful,
    }

    
    public enum BaseCampReturnCodes {
        
        BadUserNameOrPassword,
        
        NetworkProblems,
        
        InvalidSessionID,
        
        BadUserID,
        
        Success,
        
        SystemClosed,
        
        UserLocked,
        
        SystemError,
        
        QuoteExpired,
        
        QuoteInvalid,
        
        ServerError,
        
        DataConcurrencyError,
        
        DBNull,
        
        AccessServerDatabaseError,
        
        InvalidDirectory,
        
        InvalidFile,
        
        QuoteLocked,
        
        UserNotFound,
        
        Canceled,
        
        SupportIssue,
        
        SuccessButPasswordAboutToExpire,
        
        PasswordExpired,
        
        DataNotFoundInDatabase,
        
        NotFinished,
        
        InvalidUserForApplication,
        
        InvalidAuthenticationKey,
        
        InactiveUser,
        
        QuoteHasBeenArchived,
    }
}

namespace ZALDETIA.AutoloaderLib.sAutoloader {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class IsAliveCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal IsAliveCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public bool Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[0]));
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class AreFilesExistCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal AreFilesExistCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public bool Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[0]));
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class IsFileExistCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal IsFileExistCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public bool Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((bool)(this.results[0]));
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class FilesCountCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal FilesCountCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public int Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((int)(this.results[0]));
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetDotNetFrameworkVersionCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal GetDotNetFrameworkVersionCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ZALDETIA.AutoloaderLib.sAutoloader.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.AutoloaderLib.sAutoloader.ReturnCodes)(this.results[0]));
            }
        }
        
        public float version {
            get {
                this.RaiseExceptionIfNecessary();
                return ((float)(this.results[1]));
            }
        }
        
        public string basePath {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[2]));
            }
        }
        
        public string fileName {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[3]));
            }
        }
        
        public long fileSize {
            get {
                this.RaiseExceptionIfNecessary();
                return ((long)(this.results[4]));
            }
        }
        
        public int totalChunks {
            get {
                this.RaiseExceptionIfNecessary();
                return ((int)(this.results[5]));
            }
        }
    }
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetUserPermissionListCompletedEventArgs : System.ComponentModel.AsyncCompletedEventArgs {
        
        private object[] results;
        
        internal GetUserPermissionListCompletedEventArgs(object[] results, System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        public ZALDETIA.AutoloaderLib.sAutoloader.ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ZALDETIA.AutoloaderLib.sAutoloader.ReturnCodes)(this.results[0]));
            }
        }
        
        public int UserBatchList {
            get {
                this.RaiseExceptionIfNecessary();
                return ((int)(this.results[1]));
            }
        }
    }
}
