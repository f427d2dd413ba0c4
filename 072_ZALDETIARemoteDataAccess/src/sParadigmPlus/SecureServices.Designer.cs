namespace ZALDETIA.RemoteDataAccess.sParadigmPlus {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    

    /// <remarks/>
    public partial class SecureServices : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public System.IAsyncResult BeginGetDiscountCodes(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetDiscountCodes", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetDiscountCodes(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetDiscountCodesAsync(string sXML) {
            this.GetDiscountCodesAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetDiscountCodesAsync(string sXML, object userState) {
            if ((this.GetDiscountCodesOperationCompleted == null)) {
                this.GetDiscountCodesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDiscountCodesOperationCompleted);
            }
            this.InvokeAsync("GetDiscountCodes", new object[] {
                        sXML}, this.GetDiscountCodesOperationCompleted, userState);
        }
        
        private void OnGetDiscountCodesOperationCompleted(object arg) {
            if ((this.GetDiscountCodesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDiscountCodesCompleted(this, new GetDiscountCodesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPreferencesGlobalChanges", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPreferencesGlobalChanges(ref string sXML, System.Guid UserID, string Password) {
            object[] results = this.Invoke("GetPreferencesGlobalChanges", new object[] {
                        sXML,
                        UserID,
                        Password});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPreferencesGlobalChanges(string sXML, System.Guid UserID, string Password, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPreferencesGlobalChanges", new object[] {
                        sXML,
                        UserID,
                        Password}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPreferencesGlobalChanges(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChangesAsync(string sXML, System.Guid UserID, string Password) {
            this.GetPreferencesGlobalChangesAsync(sXML, UserID, Password, null);
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChangesAsync(string sXML, System.Guid UserID, string Password, object userState) {
            if ((this.GetPreferencesGlobalChangesOperationCompleted == null)) {
                this.GetPreferencesGlobalChangesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPreferencesGlobalChangesOperationCompleted);
            }
            this.InvokeAsync("GetPreferencesGlobalChanges", new object[] {
                        sXML,
                        UserID,
                        Password}, this.GetPreferencesGlobalChangesOperationCompleted, userState);
        }
        
        private void OnGetPreferencesGlobalChangesOperationCompleted(object arg) {
            if ((this.GetPreferencesGlobalChangesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPreferencesGlobalChangesCompleted(this, new GetPreferencesGlobalChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPreferencesGlobalChanges2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPreferencesGlobalChanges2(out System.Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out System.DateTime[] PreferencesLastUpdated, out System.DateTime[] GlobalChangesLastUpdated, out System.DateTime[] GlobalSeriesChangesLastUpdated) {
            object[] results = this.Invoke("GetPreferencesGlobalChanges2", new object[0]);
            Configurators = ((System.Guid[])(results[1]));
            PreferencesXML = ((string[])(results[2]));
            GlobalChangesXML = ((string[])(results[3]));
            GlobalSeriesChangesXML = ((string[])(results[4]));
            PreferencesLastUpdated = ((System.DateTime[])(results[5]));
            GlobalChangesLastUpdated = ((System.DateTime[])(results[6]));
            GlobalSeriesChangesLastUpdated = ((System.DateTime[])(results[7]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPreferencesGlobalChanges2(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPreferencesGlobalChanges2", new object[0], callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPreferencesGlobalChanges2(System.IAsyncResult asyncResult, out System.Guid[] Configurators, out string[] PreferencesXML, out string[] GlobalChangesXML, out string[] GlobalSeriesChangesXML, out System.DateTime[] PreferencesLastUpdated, out System.DateTime[] GlobalChangesLastUpdated, out System.DateTime[] GlobalSeriesChangesLastUpdated) {
            object[] results = this.EndInvoke(asyncResult);
            Configurators = ((System.Guid[])(results[1]));
            PreferencesXML = ((string[])(results[2]));
            GlobalChangesXML = ((string[])(results[3]));
            GlobalSeriesChangesXML = ((string[])(results[4]));
            PreferencesLastUpdated = ((System.DateTime[])(results[5]));
            GlobalChangesLastUpdated = ((System.DateTime[])(results[6]));
            GlobalSeriesChangesLastUpdated = ((System.DateTime[])(results[7]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChanges2Async() {
            this.GetPreferencesGlobalChanges2Async(null);
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChanges2Async(object userState) {
            if ((this.GetPreferencesGlobalChanges2OperationCompleted == null)) {
                this.GetPreferencesGlobalChanges2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPreferencesGlobalChanges2OperationCompleted);
            }
            this.InvokeAsync("GetPreferencesGlobalChanges2", new object[0], this.GetPreferencesGlobalChanges2OperationCompleted, userState);
        }
        
        private void OnGetPreferencesGlobalChanges2OperationCompleted(object arg) {
            if ((this.GetPreferencesGlobalChanges2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPreferencesGlobalChanges2Completed(this, new GetPreferencesGlobalChanges2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPreferencesGlobalChangesTranslations", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPreferencesGlobalChangesTranslations(string sInputParams, out string sOutParam) {
            object[] results = this.Invoke("GetPreferencesGlobalChangesTranslations", new object[] {
                        sInputParams});
            sOutParam = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPreferencesGlobalChangesTranslations(string sInputParams, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPreferencesGlobalChangesTranslations", new object[] {
                        sInputParams}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPreferencesGlobalChangesTranslations(System.IAsyncResult asyncResult, out string sOutParam) {
            object[] results = this.EndInvoke(asyncResult);
            sOutParam = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChangesTranslationsAsync(string sInputParams) {
            this.GetPreferencesGlobalChangesTranslationsAsync(sInputParams, null);
        }
        
        /// <remarks/>
        public void GetPreferencesGlobalChangesTranslationsAsync(string sInputParams, object userState) {
            if ((this.GetPreferencesGlobalChangesTranslationsOperationCompleted == null)) {
                this.GetPreferencesGlobalChangesTranslationsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPreferencesGlobalChangesTranslationsOperationCompleted);
            }
            this.InvokeAsync("GetPreferencesGlobalChangesTranslations", new object[] {
                        sInputParams}, this.GetPreferencesGlobalChangesTranslationsOperationCompleted, userState);
        }
        
        private void OnGetPreferencesGlobalChangesTranslationsOperationCompleted(object arg) {
            if ((this.GetPreferencesGlobalChangesTranslationsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPreferencesGlobalChangesTranslationsCompleted(this, new GetPreferencesGlobalChangesTranslationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerTimeStamp", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetServerTimeStamp(ref string timestamp) {
            object[] results = this.Invoke("GetServerTimeStamp", new object[] {
                        timestamp});
            timestamp = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetServerTimeStamp(string timestamp, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetServerTimeStamp", new object[] {
                        timestamp}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetServerTimeStamp(System.IAsyncResult asyncResult, out string timestamp) {
            object[] results = this.EndInvoke(asyncResult);
            timestamp = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetServerTimeStampAsync(string timestamp) {
            this.GetServerTimeStampAsync(timestamp, null);
        }
        
        /// <remarks/>
        public void GetServerTimeStampAsync(string timestamp, object userState) {
            if ((this.GetServerTimeStampOperationCompleted == null)) {
                this.GetServerTimeStampOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetServerTimeStampOperationCompleted);
            }
            this.InvokeAsync("GetServerTimeStamp", new object[] {
                        timestamp}, this.GetServerTimeStampOperationCompleted, userState);
        }
        
        private void OnGetServerTimeStampOperationCompleted(object arg) {
            if ((this.GetServerTimeStampCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetServerTimeStampCompleted(this, new GetServerTimeStampCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FillUserDataVersioned", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FillUserDataVersioned(string serializedInput, out string serializedOutput) {
            object[] results = this.Invoke("FillUserDataVersioned", new object[] {
                        serializedInput});
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginFillUserDataVersioned(string serializedInput, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("FillUserDataVersioned", new object[] {
                        serializedInput}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndFillUserDataVersioned(System.IAsyncResult asyncResult, out string serializedOutput) {
            object[] results = this.EndInvoke(asyncResult);
            serializedOutput = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void FillUserDataVersionedAsync(string serializedInput) {
            this.FillUserDataVersionedAsync(serializedInput, null);
        }
        
        /// <remarks/>
        public void FillUserDataVersionedAsync(string serializedInput, object userState) {
            if ((this.FillUserDataVersionedOperationCompleted == null)) {
                this.FillUserDataVersionedOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFillUserDataVersionedOperationCompleted);
            }
            this.InvokeAsync("FillUserDataVersioned", new object[] {
                        serializedInput}, this.FillUserDataVersionedOperationCompleted, userState);
        }
        
        private void OnFillUserDataVersionedOperationCompleted(object arg) {
            if ((this.FillUserDataVersionedCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FillUserDataVersionedCompleted(this, new FillUserDataVersionedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FillUserData", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes FillUserData(ref UserData userobj) {
            object[] results = this.Invoke("FillUserData", new object[] {
                        userobj});
            userobj = ((UserData)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginFillUserData(UserData userobj, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("FillUserData", new object[] {
                        userobj}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndFillUserData(System.IAsyncResult asyncResult, out UserData userobj) {
            object[] results = this.EndInvoke(asyncResult);
            userobj = ((UserData)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void FillUserDataAsync(UserData userobj) {
            this.FillUserDataAsync(userobj, null);
        }
        
        /// <remarks/>
        public void FillUserDataAsync(UserData userobj, object userState) {
            if ((this.FillUserDataOperationCompleted == null)) {
                this.FillUserDataOperationCompleted = new System.Threading.SendOrPostCallback(this.OnFillUserDataOperationCompleted);
            }
            this.InvokeAsync("FillUserData", new object[] {
                        userobj}, this.FillUserDataOperationCompleted, userState);
        }
        
        private void OnFillUserDataOperationCompleted(object arg) {
            if ((this.FillUserDataCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.FillUserDataCompleted(this, new FillUserDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllReports", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetAllReports(ref string ReportXML) {
            object[] results = this.Invoke("GetAllReports", new object[] {
                        ReportXML});
            ReportXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetAllReports(string ReportXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetAllReports", new object[] {
                        ReportXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetAllReports(System.IAsyncResult asyncResult, out string ReportXML) {
            object[] results = this.EndInvoke(asyncResult);
            ReportXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetAllReportsAsync(string ReportXML) {
            this.GetAllReportsAsync(ReportXML, null);
        }
        
        /// <remarks/>
        public void GetAllReportsAsync(string ReportXML, object userState) {
            if ((this.GetAllReportsOperationCompleted == null)) {
                this.GetAllReportsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAllReportsOperationCompleted);
            }
            this.InvokeAsync("GetAllReports", new object[] {
                        ReportXML}, this.GetAllReportsOperationCompleted, userState);
        }
        
        private void OnGetAllReportsOperationCompleted(object arg) {
            if ((this.GetAllReportsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAllReportsCompleted(this, new GetAllReportsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientsToReports", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetClientsToReports(ref string ReportXML, System.Guid ClientID) {
            object[] results = this.Invoke("GetClientsToReports", new object[] {
                        ReportXML,
                        ClientID});
            ReportXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetClientsToReports(string ReportXML, System.Guid ClientID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetClientsToReports", new object[] {
                        ReportXML,
                        ClientID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetClientsToReports(System.IAsyncResult asyncResult, out string ReportXML) {
            object[] results = this.EndInvoke(asyncResult);
            ReportXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetClientsToReportsAsync(string ReportXML, System.Guid ClientID) {
            this.GetClientsToReportsAsync(ReportXML, ClientID, null);
        }
        
        /// <remarks/>
        public void GetClientsToReportsAsync(string ReportXML, System.Guid ClientID, object userState) {
            if ((this.GetClientsToReportsOperationCompleted == null)) {
                this.GetClientsToReportsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetClientsToReportsOperationCompleted);
            }
            this.InvokeAsync("GetClientsToReports", new object[] {
                        ReportXML,
                        ClientID}, this.GetClientsToReportsOperationCompleted, userState);
        }
        
        private void OnGetClientsToReportsOperationCompleted(object arg) {
            if ((this.GetClientsToReportsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetClientsToReportsCompleted(this, new GetClientsToReportsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotions(ref string sXML) {
            object[] results = this.Invoke("GetPromotions", new object[] {
                        sXML});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPromotions(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPromotions", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPromotions(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPromotionsAsync(string sXML) {
            this.GetPromotionsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetPromotionsAsync(string sXML, object userState) {
            if ((this.GetPromotionsOperationCompleted == null)) {
                this.GetPromotionsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPromotionsOperationCompleted);
            }
            this.InvokeAsync("GetPromotions", new object[] {
                        sXML}, this.GetPromotionsOperationCompleted, userState);
        }
        
        private void OnGetPromotionsOperationCompleted(object arg) {
            if ((this.GetPromotionsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPromotionsCompleted(this, new GetPromotionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotions2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotions2(ref string sXML, int PKVendorID) {
            object[] results = this.Invoke("GetPromotions2", new object[] {
                        sXML,
                        PKVendorID});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPromotions2(string sXML, int PKVendorID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPromotions2", new object[] {
                        sXML,
                        PKVendorID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPromotions2(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPromotions2Async(string sXML, int PKVendorID) {
            this.GetPromotions2Async(sXML, PKVendorID, null);
        }
        
        /// <remarks/>
        public void GetPromotions2Async(string sXML, int PKVendorID, object userState) {
            if ((this.GetPromotions2OperationCompleted == null)) {
                this.GetPromotions2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPromotions2OperationCompleted);
            }
            this.InvokeAsync("GetPromotions2", new object[] {
                        sXML,
                        PKVendorID}, this.GetPromotions2OperationCompleted, userState);
        }
        
        private void OnGetPromotions2OperationCompleted(object arg) {
            if ((this.GetPromotions2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPromotions2Completed(this, new GetPromotions2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotionsForClients", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotionsForClients(System.Guid[] ClientIDs, ref string sXML) {
            object[] results = this.Invoke("GetPromotionsForClients", new object[] {
                        ClientIDs,
                        sXML});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPromotionsForClients(System.Guid[] ClientIDs, string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPromotionsForClients", new object[] {
                        ClientIDs,
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPromotionsForClients(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPromotionsForClientsAsync(System.Guid[] ClientIDs, string sXML) {
            this.GetPromotionsForClientsAsync(ClientIDs, sXML, null);
        }
        
        /// <remarks/>
        public void GetPromotionsForClientsAsync(System.Guid[] ClientIDs, string sXML, object userState) {
            if ((this.GetPromotionsForClientsOperationCompleted == null)) {
                this.GetPromotionsForClientsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPromotionsForClientsOperationCompleted);
            }
            this.InvokeAsync("GetPromotionsForClients", new object[] {
                        ClientIDs,
                        sXML}, this.GetPromotionsForClientsOperationCompleted, userState);
        }
        
        private void OnGetPromotionsForClientsOperationCompleted(object arg) {
            if ((this.GetPromotionsForClientsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPromotionsForClientsCompleted(this, new GetPromotionsForClientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotionsForClients2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotionsForClients2(System.Guid[] ClientIDs, ref string sXML, int PKVendorID) {
            object[] results = this.Invoke("GetPromotionsForClients2", new object[] {
                        ClientIDs,
                        sXML,
                        PKVendorID});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPromotionsForClients2(System.Guid[] ClientIDs, string sXML, int PKVendorID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPromotionsForClients2", new object[] {
                        ClientIDs,
                        sXML,
                        PKVendorID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPromotionsForClients2(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPromotionsForClients2Async(System.Guid[] ClientIDs, string sXML, int PKVendorID) {
            this.GetPromotionsForClients2Async(ClientIDs, sXML, PKVendorID, null);
        }
        
        /// <remarks/>
        public void GetPromotionsForClients2Async(System.Guid[] ClientIDs, string sXML, int PKVendorID, object userState) {
            if ((this.GetPromotionsForClients2OperationCompleted == null)) {
                this.GetPromotionsForClients2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPromotionsForClients2OperationCompleted);
            }
            this.InvokeAsync("GetPromotionsForClients2", new object[] {
                        ClientIDs,
                        sXML,
                        PKVendorID}, this.GetPromotionsForClients2OperationCompleted, userState);
        }
        
        private void OnGetPromotionsForClients2OperationCompleted(object arg) {
            if ((this.GetPromotionsForClients2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPromotionsForClients2Completed(this, new GetPromotionsForClients2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotionDiscounts", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotionDiscounts(ref string sXML) {
            object[] results = this.Invoke("GetPromotionDiscounts", new object[] {
                        sXML});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetPromotionDiscounts(string sXML, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetPromotionDiscounts", new object[] {
                        sXML}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetPromotionDiscounts(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetPromotionDiscountsAsync(string sXML) {
            this.GetPromotionDiscountsAsync(sXML, null);
        }
        
        /// <remarks/>
        public void GetPromotionDiscountsAsync(string sXML, object userState) {
            if ((this.GetPromotionDiscountsOperationCompleted == null)) {
                this.GetPromotionDiscountsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetPromotionDiscountsOperationCompleted);
            }
            this.InvokeAsync("GetPromotionDiscounts", new object[] {
                        sXML}, this.GetPromotionDiscountsOperationCompleted, userState);
        }
        
        private void OnGetPromotionDiscountsOperationCompleted(object arg) {
            if ((this.GetPromotionDiscountsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetPromotionDiscountsCompleted(this, new GetPromotionDiscountsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <remarks/>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPromotionDiscounts2", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetPromotionDiscounts2(ref string sXML, int PKVendorID) {
            object[] results = this.Invoke("GetPromotionDiscounts2", new object[] {
                        sXML,
                        PKVendorID});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
    }
}
