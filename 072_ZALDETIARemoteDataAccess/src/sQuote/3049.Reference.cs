namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    
    
    public partial class QuoteService {

        private void OnSaveCompressedQuoteToServer4OperationCompleted(object arg) {
            if ((this.SaveCompressedQuoteToServer4Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveCompressedQuoteToServer4Completed(this, new SaveCompressedQuoteToServer4CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveCompressedLinesToServer", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes SaveCompressedLinesToServer([System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] alList, System.Guid userID, System.Guid machineID, System.Guid quoteID, ref string sXML, System.Guid queueID) {
            object[] results = this.Invoke("SaveCompressedLinesToServer", new object[] {
                        alList,
                        userID,
                        machineID,
                        quoteID,
                        sXML,
                        queueID});
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginSaveCompressedLinesToServer(byte[] alList, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sXML, System.Guid queueID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SaveCompressedLinesToServer", new object[] {
                        alList,
                        userID,
                        machineID,
                        quoteID,
                        sXML,
                        queueID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndSaveCompressedLinesToServer(System.IAsyncResult asyncResult, out string sXML) {
            object[] results = this.EndInvoke(asyncResult);
            sXML = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void SaveCompressedLinesToServerAsync(byte[] alList, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sXML, System.Guid queueID) {
            this.SaveCompressedLinesToServerAsync(alList, userID, machineID, quoteID, sXML, queueID, null);
        }
        
        /// <remarks/>
        public void SaveCompressedLinesToServerAsync(byte[] alList, System.Guid userID, System.Guid machineID, System.Guid quoteID, string sXML, System.Guid queueID, object userState) {
            if ((this.SaveCompressedLinesToServerOperationCompleted == null)) {
                this.SaveCompressedLinesToServerOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveCompressedLinesToServerOperationCompleted);
            }
            this.InvokeAsync("SaveCompressedLinesToServer", new object[] {
                        alList,
                        userID,
                        machineID,
                        quoteID,
                        sXML,
                        queueID}, this.SaveCompressedLinesToServerOperationCompleted, userState);
        }
        
        private void OnSaveCompressedLinesToServerOperationCompleted(object arg) {
            if ((this.SaveCompressedLinesToServerCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveCompressedLinesToServerCompleted(this, new SaveCompressedLinesToServerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeServiceRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeServiceRelationships(int problemID, int componentID, out string xml) {
            object[] results = this.Invoke("GetTouchTimeServiceRelationships", new object[] {
                        problemID,
                        componentID});
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTouchTimeServiceRelationships(int problemID, int componentID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimeServiceRelationships", new object[] {
                        problemID,
                        componentID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTouchTimeServiceRelationships(System.IAsyncResult asyncResult, out string xml) {
            object[] results = this.EndInvoke(asyncResult);
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchTimeServiceRelationshipsAsync(int problemID, int componentID) {
            this.GetTouchTimeServiceRelationshipsAsync(problemID, componentID, null);
        }
        
        /// <remarks/>
        public void GetTouchTimeServiceRelationshipsAsync(int problemID, int componentID, object userState) {
            if ((this.GetTouchTimeServiceRelationshipsOperationCompleted == null)) {
                this.GetTouchTimeServiceRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeServiceRelationshipsOperationCompleted);
            }
            this.InvokeAsync("GetTouchTimeServiceRelationships", new object[] {
                        problemID,
                        componentID}, this.GetTouchTimeServiceRelationshipsOperationCompleted, userState);
        }
        
        private void OnGetTouchTimeServiceRelationshipsOperationCompleted(object arg) {
            if ((this.GetTouchTimeServiceRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeServiceRelationshipsCompleted(this, new GetTouchTimeServiceRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        [System.Web.Services.Protocols.SoapHeaderAttribute("ZALDETIASoapHeaderValue", Direction=System.Web.Services.Protocols.SoapHeaderDirection.InOut)]
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTouchTimeProblemRelationships", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public ReturnCodes GetTouchTimeProblemRelationships(int serviceID, int componentID, out string xml) {
            object[] results = this.Invoke("GetTouchTimeProblemRelationships", new object[] {
                        serviceID,
                        componentID});
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public System.IAsyncResult BeginGetTouchTimeProblemRelationships(int serviceID, int componentID, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetTouchTimeProblemRelationships", new object[] {
                        serviceID,
                        componentID}, callback, asyncState);
        }
        
        /// <remarks/>
        public ReturnCodes EndGetTouchTimeProblemRelationships(System.IAsyncResult asyncResult, out string xml) {
            object[] results = this.EndInvoke(asyncResult);
            xml = ((string)(results[1]));
            return ((ReturnCodes)(results[0]));
        }
        
        /// <remarks/>
        public void GetTouchTimeProblemRelationshipsAsync(int serviceID, int componentID) {
            this.GetTouchTimeProblemRelationshipsAsync(serviceID, componentID, null);
        }
        
        /// <remarks/>
        public void GetTouchTimeProblemRelationshipsAsync(int serviceID, int componentID, object userState) {
            if ((this.GetTouchTimeProblemRelationshipsOperationCompleted == null)) {
                this.GetTouchTimeProblemRelationshipsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetTouchTimeProblemRelationshipsOperationCompleted);
            }
            this.InvokeAsync("GetTouchTimeProblemRelationships", new object[] {
                        serviceID,
                        componentID}, this.GetTouchTimeProblemRelationshipsOperationCompleted, userState);
        }
        
        private void OnGetTouchTimeProblemRelationshipsOperationCompleted(object arg) {
            if ((this.GetTouchTimeProblemRelationshipsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetTouchTimeProblemRelationshipsCompleted(this, new GetTouchTimeProblemRelationshipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <remarks/>
        public new void CancelAsync(object userState) {
            base.CancelAsync(userState);
        }
        
        private bool IsLocalFileSystemWebService(string url) {
            if (((url == null) 
                        || (url == string.Empty))) {
                return false;
            }
            System.Uri wsUri = new System.Uri(url);
            if (((wsUri.Port >= 1024) 
                        && (string.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) == 0))) {
                return true;
            }
            return false;
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ClientContact : WELLERIAWebServicesCommonBinarySerialization {
        
        private int clientContactIDField;
        
        private string nameField;
        
        private string roleField;
        
        private string faxField;
        
        private string phoneField;
        
        private string mobilePhoneField;
        
        private string emailField;
        
        private bool sendOrderAckToThisFaxField;
        
        /// <remarks/>
        public int ClientContactID {
            get {
                return this.clientContactIDField;
            }
            set {
                this.clientContactIDField = value;
            }
        }
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        public string Role {
            get {
                return this.roleField;
            }
            set {
                this.roleField = value;
            }
        }
        
        /// <remarks/>
        public string Fax {
            get {
                return this.faxField;
            }
            set {
                this.faxField = value;
            }
        }
        
        /// <remarks/>
        public string Phone {
            get {
                return this.phoneField;
            }
            set {
                this.phoneField = value;
            }
        }
        
        /// <remarks/>
        public string MobilePhone {
            get {
                return this.mobilePhoneField;
            }
            set {
                this.mobilePhoneField = value;
            }
        }
        
        /// <remarks/>
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
            }
        }
        
        /// <remarks/>
        public bool SendOrderAckToThisFax {
            get {
                return this.sendOrderAckToThisFaxField;
            }
            set {
                this.sendOrderAckToThisFaxField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ClientGrouping))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(LineItemTouchTime))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(DiscountCode))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(clsPreferences))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(QuotingPreferences))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ClientShippingMethods))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ClientAddress))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(Clients))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(NameGUID))]
    public abstract class WELLERIABinarySerialization {
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class GuidInt {
        
        private System.Guid guidKeyField;
        
        private int intKeyField;
        
        private bool deletedField;
        
        private bool displayField;
        
        /// <remarks/>
        public System.Guid GuidKey {
            get {
                return this.guidKeyField;
            }
            set {
                this.guidKeyField = value;
            }
        }
        
        /// <remarks/>
        public int IntKey {
            get {
                return this.intKeyField;
            }
            set {
                this.intKeyField = value;
            }
        }
        
        /// <remarks/>
        public bool Deleted {
            get {
                return this.deletedField;
            }
            set {
                this.deletedField = value;
            }
        }
        
        /// <remarks/>
        public bool Display {
            get {
                return this.displayField;
            }
            set {
                this.displayField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ClientGrouping : WELLERIABinarySerialization {
        
        private System.Guid clientGroupingIDField;
        
        private string groupBackendNameField;
        
        private string groupTypeField;
        
        private string integrationIDField;
        
        private string integrationID2Field;
        
        /// <remarks/>
        public System.Guid ClientGroupingID {
            get {
                return this.clientGroupingIDField;
            }
            set {
                this.clientGroupingIDField = value;
            }
        }
        
        /// <remarks/>
        public string GroupBackendName {
            get {
                return this.groupBackendNameField;
            }
            set {
                this.groupBackendNameField = value;
            }
        }
        
        /// <remarks/>
        public string GroupType {
            get {
                return this.groupTypeField;
            }
            set {
                this.groupTypeField = value;
            }
        }
        
        /// <remarks/>
        public string IntegrationID {
            get {
                return this.integrationIDField;
            }
            set {
                this.integrationIDField = value;
            }
        }
        
        /// <remarks/>
        public string IntegrationID2 {
            get {
                return this.integrationID2Field;
            }
            set {
                this.integrationID2Field = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class LineItemTouchTime : WELLERIABinarySerialization {
        
        private System.Guid lineItemIDField;
        
        private int componentIDField;
        
        private int serviceIDField;
        
        private int problemIDField;
        
        private TouchTimeRateType rateTypeField;
        
        private int crewSizeField;
        
        private int skillLevelField;
        
        private int reasonCodeIDField;
        
        private int quantityField;
        
        private bool multiplyByLineQtyField;
        
        private bool noChargeField;
        
        private int totalTimeField;
        
        private bool completeField;
        
        /// <remarks/>
        public System.Guid LineItemID {
            get {
                return this.lineItemIDField;
            }
            set {
                this.lineItemIDField = value;
            }
        }
        
        /// <remarks/>
        public int ComponentID {
            get {
                return this.componentIDField;
            }
            set {
                this.componentIDField = value;
            }
        }
        
        /// <remarks/>
        public int ServiceID {
            get {
                return this.serviceIDField;
            }
            set {
                this.serviceIDField = value;
            }
        }
        
        /// <remarks/>
        public int ProblemID {
            get {
                return this.problemIDField;
            }
            set {
                this.problemIDField = value;
            }
        }
        
        /// <remarks/>
        public TouchTimeRateType RateType {
            get {
                return this.rateTypeField;
            }
            set {
                this.rateTypeField = value;
            }
        }
        
        /// <remarks/>
        public int CrewSize {
            get {
                return this.crewSizeField;
            }
            set {
                this.crewSizeField = value;
            }
        }
        
        /// <remarks/>
        public int SkillLevel {
            get {
                return this.skillLevelField;
            }
            set {
                this.skillLevelField = value;
            }
        }
        
        /// <remarks/>
        public int ReasonCodeID {
            get {
                return this.reasonCodeIDField;
            }
            set {
                this.reasonCodeIDField = value;
            }
        }
        
        /// <remarks/>
        public int Quantity {
            get {
                return this.quantityField;
            }
            set {
                this.quantityField = value;
            }
        }
        
        /// <remarks/>
        public bool MultiplyByLineQty {
            get {
                return this.multiplyByLineQtyField;
            }
            set {
                this.multiplyByLineQtyField = value;
            }
        }
        
        /// <remarks/>
        public bool NoCharge {
            get {
                return this.noChargeField;
            }
            set {
                this.noChargeField = value;
            }
        }
        
        /// <remarks/>
        public int TotalTime {
            get {
                return this.totalTimeField;
            }
            set {
                this.totalTimeField = value;
            }
        }
        
        /// <remarks/>
        public bool Complete {
            get {
                return this.completeField;
            }
            set {
                this.completeField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class clsPreferences : WELLERIABinarySerialization {
        
        private string nameField;
        
        private string answerNameField;
        
        private string answerValueField;
        
        private string groupNameField;
        
        private string backendGroupNameField;
        
        private string headerNameField;
        
        private string overrideNameField;
        
        private string overrideQuestionAnswerNameField;
        
        private int brandIDField;
        
        /// <remarks/>
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
            }
        }
        
        /// <remarks/>
        public string AnswerName {
            get {
                return this.answerNameField;
            }
            set {
                this.answerNameField = value;
            }
        }
        
        /// <remarks/>
        public string AnswerValue {
            get {
                return this.answerValueField;
            }
            set {
                this.answerValueField = value;
            }
        }
        
        /// <remarks/>
        public string GroupName {
            get {
                return this.groupNameField;
            }
            set {
                this.groupNameField = value;
            }
        }
        
        /// <remarks/>
        public string BackendGroupName {
            get {
                return this.backendGroupNameField;
            }
            set {
                this.backendGroupNameField = value;
            }
        }
        
        /// <remarks/>
        public string HeaderName {
            get {
                return this.headerNameField;
            }
            set {
                this.headerNameField = value;
            }
        }
        
        /// <remarks/>
        public string OverrideName {
            get {
                return this.overrideNameField;
            }
            set {
                this.overrideNameField = value;
            }
        }
        
        /// <remarks/>
        public string OverrideQuestionAnswerName {
            get {
                return this.overrideQuestionAnswerNameField;
            }
            set {
                this.overrideQuestionAnswerNameField = value;
            }
        }
        
        /// <remarks/>
        public int BrandID {
            get {
                return this.brandIDField;
            }
            set {
                this.brandIDField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class QuotingPreferences : WELLERIABinarySerialization {
        
        private clsPreferences[] configuratorPreferencesField;
        
        private DiscountCode[] discountCodesField;
        
        private DiscountCode[] customerListPriceCodesField;
        
        private LineItemTouchTime[] touchTimesField;
        
        private double tax1Field;
        
        private double tax2Field;
        
        private float marginAmtField;
        
        private float marginPctField;
        
        private float cPCMarkupAmtField;
        
        private float cPCMarkupPctField;
        
        private float twoStepMarkupAmtField;
        
        private float twoStepMarkupPctField;
        
        private float freightAmtField;
        
        private float freightPctField;
        
        private bool freightTaxableField;
        
        private float laborAmtField;
        
        private float laborPctField;
        
        private bool laborTaxableField;
        
        private MarkupTypes markupTypeField;
        
        private string disclaimerField;
        
        private MarkupTypes markupTypeFromDealerPointField;
        
        /// <remarks/>
        public clsPreferences[] ConfiguratorPreferences {
            get {
                return this.configuratorPreferencesField;
            }
            set {
                this.configuratorPreferencesField = value;
            }
        }
        
        /// <remarks/>
        public DiscountCode[] DiscountCodes {
            get {
                return this.discountCodesField;
            }
            set {
                this.discountCodesField = value;
            }
        }
        
        /// <remarks/>
        public DiscountCode[] CustomerListPriceCodes {
            get {
                return this.customerListPriceCodesField;
            }
            set {
                this.customerListPriceCodesField = value;
            }
        }
        
        /// <remarks/>
        public LineItemTouchTime[] TouchTimes {
            get {
                return this.touchTimesField;
            }
            set {
                this.touchTimesField = value;
            }
        }
        
        /// <remarks/>
        public double Tax1 {
            get {
                return this.tax1Field;
            }
            set {
                this.tax1Field = value;
            }
        }
        
        /// <remarks/>
        public double Tax2 {
            get {
                return this.tax2Field;
            }
            set {
                this.tax2Field = value;
            }
        }
        
        /// <remarks/>
        public float MarginAmt {
            get {
                return this.marginAmtField;
            }
            set {
                this.marginAmtField = value;
            }
        }
        
        /// <remarks/>
        public float MarginPct {
            get {
                return this.marginPctField;
            }
            set {
                this.marginPctField = value;
            }
        }
        
        /// <remarks/>
        public float CPCMarkupAmt {
            get {
                return this.cPCMarkupAmtField;
            }
            set {
                this.cPCMarkupAmtField = value;
            }
        }
        
        /// <remarks/>
        public float CPCMarkupPct {
            get {
                return this.cPCMarkupPctField;
            }
            set {
                this.cPCMarkupPctField = value;
            }
        }
        
        /// <remarks/>
        public float TwoStepMarkupAmt {
            get {
                return this.twoStepMarkupAmtField;
            }
            set {
                this.twoStepMarkupAmtField = value;
            }
        }
        
        /// <remarks/>
        public float TwoStepMarkupPct {
            get {
                return this.twoStepMarkupPctField;
            }
            set {
                this.twoStepMarkupPctField = value;
            }
        }
        
        /// <remarks/>
        public float FreightAmt {
            get {
                return this.freightAmtField;
            }
            set {
                this.freightAmtField = value;
            }
        }
        
        /// <remarks/>
        public float FreightPct {
            get {
                return this.freightPctField;
            }
            set {
                this.freightPctField = value;
            }
        }
        
        /// <remarks/>
        public bool FreightTaxable {
            get {
                return this.freightTaxableField;
            }
            set {
                this.freightTaxableField = value;
            }
        }
        
        /// <remarks/>
        public float LaborAmt {
            get {
                return this.laborAmtField;
            }
            set {
                this.laborAmtField = value;
            }
        }
        
        /// <remarks/>
        public float LaborPct {
            get {
                return this.laborPctField;
            }
            set {
                this.laborPctField = value;
            }
        }
        
        /// <remarks/>
        public bool LaborTaxable {
            get {
                return this.laborTaxableField;
            }
            set {
                this.laborTaxableField = value;
            }
        }
        
        /// <remarks/>
        public MarkupTypes MarkupType {
            get {
                return this.markupTypeField;
            }
            set {
                this.markupTypeField = value;
            }
        }
        
        /// <remarks/>
        public string Disclaimer {
            get {
                return this.disclaimerField;
            }
            set {
                this.disclaimerField = value;
            }
        }
        
        /// <remarks/>
        public MarkupTypes MarkupTypeFromDealerPoint {
            get {
                return this.markupTypeFromDealerPointField;
            }
            set {
                this.markupTypeFromDealerPointField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class ClientShippingMethods : WELLERIABinarySerialization {
        
        private System.Guid shippingMethodIDField;
        
        private int defaultFOBField;
        
        /// <remarks/>
        public System.Guid ShippingMethodID {
            get {
                return this.shippingMethodIDField;
            }
            set {
                this.shippingMethodIDField = value;
            }
        }
        
        /// <remarks/>
        public int DefaultFOB {
            get {
                return this.defaultFOBField;
            }
            set {
                this.defaultFOBField = value;
            }
        }
    }
}
