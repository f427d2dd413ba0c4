namespace ZALDETIA.RemoteDataAccess.sQuote {
    using WeltaRia.WebCommon;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using System.Xml.Serialization;
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public partial class Clients : WELLERIABinarySerialization {
        
        private System.Guid clientIDField;
        
        private string clientNameField;
        
        private string billNameField;
        
        private string billToField;
        
        private string billAddress1Field;
        
        private string billAddress2Field;
        
        private string billAddress3Field;
        
        private string billCityField;
        
        private string billCountyField;
        
        private string billStateField;
        
        private string billZipField;
        
        private string billFaxField;
        
        private string billPhoneField;
        
        private string billMobilePhoneField;
        
        private string integrationIDField;
        
        private string integrationID2Field;
        
        private string integrationID3Field;
        
        private string extraDataField;
        
        private string minMarkupPctField;
        
        private string maxMarkupPctField;
        
        private string minMarkupAmtField;
        
        private string maxMarkupAmtField;
        
        private string tax1Field;
        
        private string tax2Field;
        
        private string securityXMLField;
        
        private string commentField;
        
        private string clientTermsField;
        
        private bool creditHoldField;
        
        private double creditLimitField;
        
        private bool hasCreditLimitField;
        
        private int productionPriorityField;
        
        private string billCountryField;
        
        private string contactNameField;
        
        private StatusTypes statusField;
        
        private System.Guid defaultShipAddressIDField;
        
        private string routeCodeField;
        
        private string dropNumberField;
        
        private string shipZoneField;
        
        private int needsAttentionField;
        
        private OrderAckTypes orderAckTypeField;
        
        private CurrencyCodeTypes currencyCodeField;
        
        private string emailField;
        
        private int markupTypeField;
        
        private string taxIDField;
        
        private string[] extraFieldsField;
        
        private string extraFieldLargeField;
        
        private int clientTaxCodeIDField;
        
        private bool taxExemptField;
        
        private System.Guid defaultSalesRepField;
        
        private int fulfillmentTypeField;
        
        private string proposalTermsConditionsField;
        
        private string contractTermsConditionsField;
        
        private string manufacturerWarrantyField;
        
        private string clientWarrantyField;
        
        private double freightField;
        
        private bool installationField;
        
        private ClientAddress[] clientAddrField;
        
        private System.Guid[] childClientIDsField;
        
        private int[] brandIDsField;
        
        private int[] warrantyIDsField;
        
        private bool pORequiredField;
        
        private float customUpchargeField;
        
        private bool requireQuoteVerificationField;
        
        private System.DateTime fenmeRoExternalClientSearchUpdateField;
        
        private GuidInt[] pKVendorMappingsField;
        
        private DealerClientType dealerClientTypeField;
        
        private CreditCardTypes creditCardTypeField;
        
        private string creditCardNumberField;
        
        private string creditCardExpirationDateField;
        
        private string creditCardVerificationNumberField;
        
        private int currencyIDField;
        
        private int salesTerritoryIDField;
        
        private bool useCustomerListPriceCodesField;
        
        private System.DateTime lastPricingUpdateField;
        
        private QuotingPreferences preferencesField;
        
        private double quoteClientMarkupSetupChargeField;
        
        private ReleaseScreensOption releaseScreensOptionField;
        
        private double creditBalanceField;
        
        private ClientContact[] clientContactsField;
        
        private bool requiresRetentionField;
        
        private double defaultRetentionPctField;
        
        private HeldItemDeliveryMethods defaultHeldItemDeliveryMethodField;
        
        private int retentionBillDateTimespanField;
        
        private bool twoStepField;
        
        private ClientGrouping[] clientGroupingsField;
        
        private bool indirectUserAssociationField;
        
        private string orderIntegrationAssemblyField;
        
        private string orderIntegrationClassField;
        
        private string orderIntegrationCaptionField;
        
        private string retailExtendedWarrantyField;
        
        private bool eligibleForExtendedWarrantyField;
        
        public System.Guid ClientID {
            get {
                return this.clientIDField;
            }
            set {
                this.clientIDField = value;
            }
        }
        
        public string ClientName {
            get {
                return this.clientNameField;
            }
            set {
                this.clientNameField = value;
            }
        }
        
        public string BillName {
            get {
                return this.billNameField;
            }
            set {
                this.billNameField = value;
            }
        }
        
        public string BillTo {
            get {
                return this.billToField;
            }
            set {
                this.billToField = value;
            }
        }
        
        public string BillAddress1 {
            get {
                return this.billAddress1Field;
            }
            set {
                this.billAddress1Field = value;
            }
        }
        
        public string BillAddress2 {
            get {
                return this.billAddress2Field;
            }
            set {
                this.billAddress2Field = value;
            }
        }
        
        public string BillAddress3 {
            get {
                return this.billAddress3Field;
            }
            set {
                this.billAddress3Field = value;
            }
        }
        
        public string BillCity {
            get {
                return this.billCityField;
            }
            set {
                this.billCityField = value;
            }
        }
        
        public string BillCounty {
            get {
                return this.billCountyField;
            }
            set {
                this.billCountyField = value;
            }
        }
        
        public string BillState {
            get {
                return this.billStateField;
            }
            set {
                this.billStateField = value;
            }
        }
        
        public string BillZip {
            get {
                return this.billZipField;
            }
            set {
                this.billZipField = value;
            }
        }
        
        public string BillFax {
            get {
                return this.billFaxField;
            }
            set {
                this.billFaxField = value;
            }
        }
        
        public string BillPhone {
            get {
                return this.billPhoneField;
            }
            set {
                this.billPhoneField = value;
            }
        }
        
        public string BillMobilePhone {
            get {
                return this.billMobilePhoneField;
            }
            set {
                this.billMobilePhoneField = value;
            }
        }
        
        public string IntegrationID {
            get {
                return this.integrationIDField;
            }
            set {
                this.integrationIDField = value;
            }
        }
        
        public string IntegrationID2 {
            get {
                return this.integrationID2Field;
            }
            set {
                this.integrationID2Field = value;
            }
        }
        
        public string IntegrationID3 {
            get {
                return this.integrationID3Field;
            }
            set {
                this.integrationID3Field = value;
            }
        }
        
        public string ExtraData {
            get {
                return this.extraDataField;
            }
            set {
                this.extraDataField = value;
            }
        }
        
        public string MinMarkupPct {
            get {
                return this.minMarkupPctField;
            }
            set {
                this.minMarkupPctField = value;
            }
        }
        
        public string MaxMarkupPct {
            get {
                return this.maxMarkupPctField;
            }
            set {
                this.maxMarkupPctField = value;
            }
        }
        
        public string MinMarkupAmt {
            get {
                return this.minMarkupAmtField;
            }
            set {
                this.minMarkupAmtField = value;
            }
        }
        
        public string MaxMarkupAmt {
            get {
                return this.maxMarkupAmtField;
            }
            set {
                this.maxMarkupAmtField = value;
            }
        }
        
        public string Tax1 {
            get {
                return this.tax1Field;
            }
            set {
                this.tax1Field = value;
            }
        }
        
        public string Tax2 {
            get {
                return this.tax2Field;
            }
            set {
                this.tax2Field = value;
            }
        }
        
        public string SecurityXML {
            get {
                return this.securityXMLField;
            }
            set {
                this.securityXMLField = value;
            }
        }
        
        public string Comment {
            get {
                return this.commentField;
            }
            set {
                this.commentField = value;
            }
        }
        
        public string ClientTerms {
            get {
                return this.clientTermsField;
            }
            set {
                this.clientTermsField = value;
            }
        }
        
        public bool CreditHold {
            get {
                return this.creditHoldField;
            }
            set {
                this.creditHoldField = value;
            }
        }
        
        public double CreditLimit {
            get {
                return this.creditLimitField;
            }
            set {
                this.creditLimitField = value;
            }
        }
        
        public bool HasCreditLimit {
            get {
                return this.hasCreditLimitField;
            }
            set {
                this.hasCreditLimitField = value;
            }
        }
        
        public int ProductionPriority {
            get {
                return this.productionPriorityField;
            }
            set {
                this.productionPriorityField = value;
            }
        }
        
        public string BillCountry {
            get {
                return this.billCountryField;
            }
            set {
                this.billCountryField = value;
            }
        }
        
        public string ContactName {
            get {
                return this.contactNameField;
            }
            set {
                this.contactNameField = value;
            }
        }
        
        public StatusTypes Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
            }
        }
        
        public System.Guid DefaultShipAddressID {
            get {
                return this.defaultShipAddressIDField;
            }
            set {
                this.defaultShipAddressIDField = value;
            }
        }
        
        public string RouteCode {
            get {
                return this.routeCodeField;
            }
            set {
                this.routeCodeField = value;
            }
        }
        
        public string DropNumber {
            get {
                return this.dropNumberField;
            }
            set {
                this.dropNumberField = value;
            }
        }
        
        public string ShipZone {
            get {
                return this.shipZoneField;
            }
            set {
                this.shipZoneField = value;
            }
        }
        
        public int NeedsAttention {
            get {
                return this.needsAttentionField;
            }
            set {
                this.needsAttentionField = value;
            }
        }
        
        public OrderAckTypes OrderAckType {
            get {
                return this.orderAckTypeField;
            }
            set {
                this.orderAckTypeField = value;
            }
        }
        
        public CurrencyCodeTypes CurrencyCode {
            get {
                return this.currencyCodeField;
            }
            set {
                this.currencyCodeField = value;
            }
        }
        
        public string Email {
            get {
                return this.emailField;
            }
            set {
                this.emailField = value;
            }
        }
        
        public int markupType {
            get {
                return this.markupTypeField;
            }
            set {
                this.markupTypeField = value;
            }
        }
        
        public string TaxID {
            get {
                return this.taxIDField;
            }
            set {
                this.taxIDField = value;
            }
        }
        
        public string[] ExtraFields {
            get {
                return this.extraFieldsField;
            }
            set {
                this.extraFieldsField = value;
            }
        }
        
        public string ExtraFieldLarge {
            get {
                return this.extraFieldLargeField;
            }
            set {
                this.extraFieldLargeField = value;
            }
        }
        
        public int ClientTaxCodeID {
            get {
                return this.clientTaxCodeIDField;
            }
            set {
                this.clientTaxCodeIDField = value;
            }
        }
        
        public bool TaxExempt {
            get {
                return this.taxExemptField;
            }
            set {
                this.taxExemptField = value;
            }
        }
        
        public System.Guid DefaultSalesRep {
            get {
                return this.defaultSalesRepField;
            }
            set {
                this.defaultSalesRepField = value;
            }
        }
        
        public int FulfillmentType {
            get {
                return this.fulfillmentTypeField;
            }
            set {
                this.fulfillmentTypeField = value;
            }
        }
        
        public string ProposalTermsConditions {
            get {
                return this.proposalTermsConditionsField;
            }
            set {
                this.proposalTermsConditionsField = value;
            }
        }
        
        public string ContractTermsConditions {
            get {
                return this.contractTermsConditionsField;
            }
            set {
                this.contractTermsConditionsField = value;
            }
        }
        
        public string ManufacturerWarranty {
            get {
                return this.manufacturerWarrantyField;
            }
            set {
                this.manufacturerWarrantyField = value;
            }
        }
        
        public string ClientWarranty {
            get {
                return this.clientWarrantyField;
            }
            set {
                this.clientWarrantyField = value;
            }
        }
        
        public double Freight {
            get {
                return this.freightField;
            }
            set {
                this.freightField = value;
            }
        }
        
        public bool Installation {
            get {
                return this.installationField;
            }
            set {
                this.installationField = value;
            }
        }
        
        public ClientAddress[] ClientAddr {
            get {
                return this.clientAddrField;
            }
            set {
                this.clientAddrField = value;
            }
        }
        
        public System.Guid[] ChildClientIDs {
            get {
                return this.childClientIDsField;
            }
            set {
                this.childClientIDsField = value;
            }
        }
        
        public int[] BrandIDs {
            get {
                return this.brandIDsField;
            }
            set {
                this.brandIDsField = value;
            }
        }
        
        public int[] WarrantyIDs {
            get {
                return this.warrantyIDsField;
            }
            set {
                this.warrantyIDsField = value;
            }
        }
        
        public bool PORequired {
            get {
                return this.pORequiredField;
            }
            set {
                this.pORequiredField = value;
            }
        }
        
        public float CustomUpcharge {
            get {
                return this.customUpchargeField;
            }
            set {
                this.customUpchargeField = value;
            }
        }
        
        public bool RequireQuoteVerification {
            get {
                return this.requireQuoteVerificationField;
            }
            set {
                this.requireQuoteVerificationField = value;
            }
        }
        
        public System.DateTime FENMEROExternalClientSearchUpdate {
            get {
                return this.fenmeRoExternalClientSearchUpdateField;
            }
            set {
                this.fenmeRoExternalClientSearchUpdateField = value;
            }
        }
        
        public GuidInt[] PKVendorMappings {
            get {
                return this.pKVendorMappingsField;
            }
            set {
                this.pKVendorMappingsField = value;
            }
        }
        
        public DealerClientType DealerClientType {
            get {
                return this.dealerClientTypeField;
            }
            set {
                this.dealerClientTypeField = value;
            }
        }
        
        public CreditCardTypes CreditCardType {
            get {
                return this.creditCardTypeField;
            }
            set {
                this.creditCardTypeField = value;
            }
        }
        
        public string CreditCardNumber {
            get {
                return this.creditCardNumberField;
            }
            set {
                this.creditCardNumberField = value;
            }
        }
        
        public string CreditCardExpirationDate {
            get {
                return this.creditCardExpirationDateField;
            }
            set {
                this.creditCardExpirationDateField = value;
            }
        }
        
        public string CreditCardVerificationNumber {
            get {
                return this.creditCardVerificationNumberField;
            }
            set {
                this.creditCardVerificationNumberField = value;
            }
        }
        
        public int CurrencyID {
            get {
                return this.currencyIDField;
            }
            set {
                this.currencyIDField = value;
            }
        }
        
        public int SalesTerritoryID {
            get {
                return this.salesTerritoryIDField;
            }
            set {
                this.salesTerritoryIDField = value;
            }
        }
        
        public bool UseCustomerListPriceCodes {
            get {
                return this.useCustomerListPriceCodesField;
            }
            set {
                this.useCustomerListPriceCodesField = value;
            }
        }
        
        public System.DateTime LastPricingUpdate {
            get {
                return this.lastPricingUpdateField;
            }
            set {
                this.lastPricingUpdateField = value;
            }
        }
        
        public QuotingPreferences Preferences {
            get {
                return this.preferencesField;
            }
            set {
                this.preferencesField = value;
            }
        }
        
        public double QuoteClientMarkupSetupCharge {
            get {
                return this.quoteClientMarkupSetupChargeField;
            }
            set {
                this.quoteClientMarkupSetupChargeField = value;
            }
        }
        
        public ReleaseScreensOption ReleaseScreensOption {
            get {
                return this.releaseScreensOptionField;
            }
            set {
                this.releaseScreensOptionField = value;
            }
        }
        
        public double CreditBalance {
            get {
                return this.creditBalanceField;
            }
            set {
                this.creditBalanceField = value;
            }
        }
        
        public ClientContact[] ClientContacts {
            get {
                return this.clientContactsField;
            }
            set {
                this.clientContactsField = value;
            }
        }
        
        public bool RequiresRetention {
            get {
                return this.requiresRetentionField;
            }
            set {
                this.requiresRetentionField = value;
            }
        }
        
        public double DefaultRetentionPct {
            get {
                return this.defaultRetentionPctField;
            }
            set {
                this.defaultRetentionPctField = value;
            }
        }
        
        public HeldItemDeliveryMethods DefaultHeldItemDeliveryMethod {
            get {
                return this.defaultHeldItemDeliveryMethodField;
            }
            set {
                this.defaultHeldItemDeliveryMethodField = value;
            }
        }
        
        public int RetentionBillDateTimespan {
            get {
                return this.retentionBillDateTimespanField;
            }
            set {
                this.retentionBillDateTimespanField = value;
            }
        }
        
        public bool TwoStep {
            get {
                return this.twoStepField;
            }
            set {
                this.twoStepField = value;
            }
        }
        
        public ClientGrouping[] ClientGroupings {
            get {
                return this.clientGroupingsField;
            }
            set {
                this.clientGroupingsField = value;
            }
        }
        
        public bool IndirectUserAssociation {
            get {
                return this.indirectUserAssociationField;
            }
            set {
                this.indirectUserAssociationField = value;
            }
        }
        
        public string OrderIntegrationAssembly {
            get {
                return this.orderIntegrationAssemblyField;
            }
            set {
                this.orderIntegrationAssemblyField = value;
            }
        }
        
        public string OrderIntegrationClass {
            get {
                return this.orderIntegrationClassField;
            }
            set {
                this.orderIntegrationClassField = value;
            }
        }
        
        public string OrderIntegrationCaption {
            get {
                return this.orderIntegrationCaptionField;
            }
            set {
                this.orderIntegrationCaptionField = value;
            }
        }
        
        public string RetailExtendedWarranty {
            get {
                return this.retailExtendedWarrantyField;
            }
            set {
                this.retailExtendedWarrantyField = value;
            }
        }
        
        public bool EligibleForExtendedWarranty {
            get {
                return this.eligibleForExtendedWarrantyField;
            }
            set {
                this.eligibleForExtendedWarrantyField = value;
            }
        }
    }
}
