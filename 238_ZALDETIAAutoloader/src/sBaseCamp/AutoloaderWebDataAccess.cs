#pragma warning disable 1591

namespace ZALDETIA.Autoloader.sBaseCamp {
    
    
    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LoadAutoloaderFilesCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// Holds the finished call's values in positional order: slot 0 is read as the ReturnCodes
        /// result and any later slots by the other getters. The constructor stores the caller's
        /// array reference as given, so the getters read whatever that array holds when they run.
        /// </summary>
        private object[] results;
        
        /// <summary>
        /// Internal, so only code in this assembly creates these arguments. The exception,
        /// cancelled and userState values pass straight to AsyncCompletedEventArgs, which exposes
        /// them to handlers as Error, Cancelled and UserState.
        /// </summary>
        internal LoadAutoloaderFilesCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                // Throws before any slot is read if the call failed or was cancelled. A failed
                // call's stored exception surfaces wrapped in a TargetInvocationException, and a
                // cancelled call throws InvalidOperationException. A handler that must not throw
                // should test Error and Cancelled before touching Result.
                this.RaiseExceptionIfNecessary();
                // This cast unboxes slot 0, so that element must hold a compatible boxed enum
                // value. A null element throws NullReferenceException, a different boxed type
                // throws InvalidCastException, and an empty array throws IndexOutOfRangeException.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                // Each getter repeats the failure check because a handler may read sXML without
                // ever reading Result, and the check must still run first.
                this.RaiseExceptionIfNecessary();
                // A reference cast, unlike the unbox above, lets a null element through. A null in
                // slot 1 reaches the handler as a null string rather than an exception, so callers
                // should not assume text is present just because Result was read without error.
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LoadBaseCampFilesCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal LoadBaseCampFilesCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            // The array is stored by reference here as in the other classes, with slot 0 the
            // return code and slot 1 the XML text read by sXML.
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Same unbox of slot 0 as in the autoloader-files arguments; a results array of at
                // least two elements is needed only once sXML is read.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LoadAllBaseCampFilesUncompressedCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal LoadAllBaseCampFilesUncompressedCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Only Result and sXML index the array, so any slots past index 1 are stored but
                // never read by this class.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class IsAliveCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        /// <summary>
        /// This class reads only slot 0, so a one-element results array is enough for Result to
        /// succeed.
        /// </summary>
        private object[] results;
        
        internal IsAliveCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // On a failed or cancelled call this getter throws instead of returning a code, so
                // a handler never sees a default ReturnCodes value standing for an error.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class SendPerformanceDataCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal SendPerformanceDataCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Like IsAlive, this reads slot 0 only. The check above still throws for a
                // cancelled call even when the array itself holds a valid code.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetBaseCampIntegrationLicenseCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal GetBaseCampIntegrationLicenseCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                this.RaiseExceptionIfNecessary();
                // Null in slot 1 yields a null sXML here too; the getter does not check Result
                // before returning the text.
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class LoadBaseCampIntegrationFilesCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal LoadBaseCampIntegrationFilesCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Result and sXML read independently, so a handler can see any pairing of code and
                // text the array holds; neither getter checks the other.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                this.RaiseExceptionIfNecessary();
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class WriteErrorRemoteCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal WriteErrorRemoteCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Only the return code is exposed, so a handler learns the call's outcome through
                // this value and through Error and Cancelled.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class WriteApplicationErrorRemoteCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal WriteApplicationErrorRemoteCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Reads slot 0 after the same failure check; no further values are carried for
                // this call.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class ApplicationErrorLoggingEnabledCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal ApplicationErrorLoggingEnabledCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 0 is the code; slot 1, read by frequency below, is an int.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public int frequency {
            get {
                this.RaiseExceptionIfNecessary();
                // Unboxing to int means a null slot 1 throws NullReferenceException instead of
                // reading as 0. For example, a results array holding a code and a boxed 30 yields
                // frequency 30.
                return ((int)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DoesPerformanceDataExistCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal DoesPerformanceDataExistCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 0 is the code; slot 1, read by DataExists below, must hold a boxed bool.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public bool DataExists {
            get {
                this.RaiseExceptionIfNecessary();
                // A false here is a value from slot 1, never a fallback. On a failed or cancelled
                // call the getter throws rather than returning false, so a false read can be
                // trusted as the stored flag.
                return ((bool)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetMaxSimultaneousRunsForAppNameCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal GetMaxSimultaneousRunsForAppNameCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // This class exposes three slots: code at 0, MaxRuns at 1, CurrentCount at 2. The
                // array must have three elements before CurrentCount can be read.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public int MaxRuns {
            get {
                this.RaiseExceptionIfNecessary();
                // Unboxes slot 1 as int. For results holding a code, 5 and 3, MaxRuns is 5 and
                // CurrentCount is 3. Neither getter compares the two, so any limit check such as 3
                // < 5 is left to the handler.
                return ((int)(this.results[1]));
            }
        }
        
        /// <remarks/>
        public int CurrentCount {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 2 is read independently of slot 1. Reading CurrentCount from a two-element
                // array throws IndexOutOfRangeException even though MaxRuns on the same object
                // succeeds.
                return ((int)(this.results[2]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class IncrementCurrentCountCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal IncrementCurrentCountCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Only the code in slot 0 is carried back; the count itself is not among the
                // values this class exposes.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class DecrementCurrentCountCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal DecrementCurrentCountCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Mirrors the increment arguments: slot 0 holds the return code, and the failure
                // check runs before it is read.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class WriteRemoteMessageCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal WriteRemoteMessageCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 0 is the only value exposed; Error and Cancelled on the base class report
                // transport failure separately from this code.
                return ((ReturnCodes)(this.results[0]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class AutoloaderConfigOverridesGetRecordsByAppNameCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal AutoloaderConfigOverridesGetRecordsByAppNameCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 0 is the code; slot 1, read by sXML below, is passed through as a string.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public string sXML {
            get {
                this.RaiseExceptionIfNecessary();
                // Returned as stored, without parsing; a null slot reaches the handler as null.
                return ((string)(this.results[1]));
            }
        }
    }

    /// <remarks/>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.4927")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    public class GetUseBackupStatusCompletedEventArgs : global::System.ComponentModel.AsyncCompletedEventArgs {
        private object[] results;
        
        internal GetUseBackupStatusCompletedEventArgs(object[] results, global::System.Exception exception, bool cancelled, object userState) : 
                base(exception, cancelled, userState) {
            this.results = results;
        }
        
        /// <remarks/>
        public ReturnCodes Result {
            get {
                this.RaiseExceptionIfNecessary();
                // Slot 0 is the code; slot 1 must hold a boxed bool for UseBackup.
                return ((ReturnCodes)(this.results[0]));
            }
        }
        
        /// <remarks/>
        public bool UseBackup {
            get {
                this.RaiseExceptionIfNecessary();
                // Unboxes slot 1, so a null element throws NullReferenceException rather than
                // reading as false. On a failed call the getter throws before reaching this line,
                // so a false result always comes from the array.
                return ((bool)(this.results[1]));
            }
        }
    }
}

#pragma warning restore 1591
